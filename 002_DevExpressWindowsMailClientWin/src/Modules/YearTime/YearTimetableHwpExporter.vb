' Turns the timetable on the FpSpread active sheet into HWP documents by opening a template,
' writing cell values into numbered fields and saving the result. Export drives the flow: it finds
' each semester's row range, detects the highest period and how far Saturday classes run, then
' picks a template through SelectTemplate. FillFields writes each sheet column through FillColumn
' and then trims rows, writes statistics and resizes the table. Every helper works on the one hwp
' object created by InitHwp, and on whatever document it has open at that moment. When both
' semesters are exported, the two temp files are merged into one document, which is saved with a
' PDF copy and handed to a viewer.
Imports System
Imports System.ComponentModel
Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.XtraSplashScreen
Imports DevExpress.Utils.Menu
Imports DevExpress.DXperience.Demos
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.Utils.Frames
Imports DevExpress.XtraScheduler
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Namespace Modules.YearTime

    ''' <summary>
    ''' 연간시간표 한글(HWP) 변환 Exporter
    ''' FpSpread → 한글 필드 변환
    ''' 월~금 + 토요양식 열 구성
    ''' </summary>
    Public Class YearTimetableHwpExporter

        ''' <summary>
        ''' Root for the template folder (프로그램자료), the Temp folder and the output folder (한글출력자료).
        ''' </summary>
        Private ReadOnly basePath As String
        Private ReadOnly schoolName As String
        Private ReadOnly tyear As String
        ''' <summary>
        ''' Grade number. It is used in the output file name, to pick the subject suffix map and to
        ''' choose which school-day row FillSisuStats keeps.
        ''' </summary>
        Private ReadOnly thak As Integer
        Private ReadOnly banLabel As String
        Private ReadOnly fp1 As FpSpread
        ''' <summary>
        ''' Read only by CountDayTypes, which scans at least 6 period columns per day even when this
        ''' is smaller.
        ''' </summary>
        Private ReadOnly maxPeriods As Integer
        ''' <summary>
        ''' Hours summary sheet: row 0 holds subject names and rows 1, 4, 7, 9 and 10 hold the
        ''' figures read by FillSisuStats and Has학자시간. When it is Nothing, both skip the summary.
        ''' </summary>
        Private sumSheet As SheetView
        ''' <summary>
        ''' Keys have the form "row_col" in sheet coordinates, for example "12_9". Resolve창체 looks
        ''' them up when a cell holds "창".
        ''' </summary>
        Private changcheMap As Dictionary(Of String, String) = Nothing
        ''' <summary>
        ''' Created by InitHwp. It is set to Nothing once the viewer takes it, so the Finally block
        ''' in Export quits only an instance that was not handed over.
        ''' </summary>
        Private hwp As HwpObjectLib.IHwpObject

        ' 시트 열 배치
        ' 좌측열: 1(주), 2(기간), 5(수업일수)
        ' 월~금: 8~17(월), 18~27(화), 28~37(수), 38~47(목), 48~57(금)
        ' 토: 58~ (토요양식)
        ' 비고: 98
        Private Const ROW_FROZEN As Integer = 2
        Private Const COL_JU As Integer = 1       ' 주 열
        Private Const COL_GIGAN As Integer = 2    ' 기간 열
        Private Const COL_SUEOP As Integer = 5    ' 수업일수 열
        Private Const COL_MON As Integer = 8      ' 월 시작열
        Private Const COL_TUE As Integer = 18     ' 화 시작열
        Private Const COL_WED As Integer = 28     ' 수 시작열
        Private Const COL_THU As Integer = 38     ' 목 시작열
        Private Const COL_FRI As Integer = 48     ' 금 시작열
        Private Const COL_SAT As Integer = 58     ' 토 시작열
        Private Const COL_BIGO As Integer = 98    ' 비고 열
        ''' <summary>
        ''' The order here fixes the first form field numbers: column 1 → 01, column 2 → 02, column
        ''' 5 → 03.
        ''' </summary>
        Private ReadOnly leftCols As Integer() = {1, 2, 5}
        ''' <summary>
        ''' Each weekday spans 10 sheet columns, and offset i is period i+1. Offsets 6 and 7
        ''' (periods 7 and 8) are filled separately into fields 71–75 and 81–85.
        ''' </summary>
        Private ReadOnly dayStarts As Integer() = {8, 18, 28, 38, 48}

        '비고 열에 쓸 양식 필드 번호
        '- 일반 5일 양식: 비고=34
        '- 토요양식: 비고=42
        Private Const BIGO_SLOT_WEEKDAY As Integer = 34
        ''' <summary>
        ''' The weekday fields take numbers 1–33 (3 left columns + 5 days × 6 periods). Saturday
        ''' periods continue from 34 up to at most 41 (8 periods), so the remark field moves to 42
        ''' on the Saturday form.
        ''' </summary>
        Private Const BIGO_SLOT_SAT As Integer = 42
        Private Const BASE_PERIODS As Integer = 6

        ''' <summary>
        ''' Only stores its arguments. hoursSummary and changcheAreaMap may be Nothing, which turns
        ''' off the summary statistics and the 창 area lookup.
        ''' </summary>
        Public Sub New(basePath As String, school As String, year As String,
                       grade As Integer, banLbl As String,
                       fp As FpSpread, maxP As Integer,
                       Optional hoursSummary As SheetView = Nothing,
                       Optional changcheAreaMap As Dictionary(Of String, String) = Nothing)
            Me.basePath = basePath
            Me.schoolName = school
            Me.tyear = year
            Me.thak = grade
            Me.banLabel = banLbl
            Me.fp1 = fp
            Me.maxPeriods = maxP
            Me.sumSheet = hoursSummary
            Me.changcheMap = changcheAreaMap
        End Sub

        ''' <summary>
        ''' 주간형 연간시간표 내보내기 — 연간 데이터를 주별 양식에 매핑.
        ''' template: 프로그램자료/연간시간표_주별.ssh → 1학기
        '''           /연간시간표_주별2.ssh → 2학기
        ''' </summary>
        Public Sub ExportWeeklyStyle(hakki As String)
            ' Weekly style uses fixed templates, skips the Saturday form, and does no empty-row
            ' deletion, statistics or table stretching.
            Export(hakki, weeklyStyle:=True)
        End Sub

        ''' <summary>
        ''' hakki selects the semesters. A value other than "1학기", "2학기" or "연간" exports nothing and
        ''' ends with the "no data" message after HWP has started.
        ''' </summary>
        Public Sub Export(hakki As String, Optional weeklyStyle As Boolean = False)
            If Not AppSettings.한글출력허용() Then Return

            ' "연간" sets both flags, which leads to the merged two-semester document.
            Dim export1Sem As Boolean = (hakki = "1학기" OrElse hakki = "연간")
            Dim export2Sem As Boolean = (hakki = "2학기" OrElse hakki = "연간")

            ' These defaults apply only when there is no active sheet: rows 2 to 2, 6 periods, no
            ' Saturday form.
            Dim sem1Start As Integer = 2, sem1End As Integer = 2
            Dim sem2Start As Integer = 2, sem2End As Integer = 2
            Dim sem1MaxP As Integer = 6, sem2MaxP As Integer = 6
            Dim sem1SatStart As Integer = 0, sem2SatStart As Integer = 0

            ' Computed once from the summary sheet. SelectTemplate uses it only for the 2nd
            ' semester.
            Dim has학자Time As Boolean = Has학자시간()

            If fp1.Sheets.Count > 0 AndAlso fp1.ActiveSheet IsNot Nothing Then
                Dim s = fp1.ActiveSheet
                ' Without a separator row, both semesters get the full sheet range. Example:
                ' separator at row 30 gives 1학기 rows 2–29 and 2학기 rows 31 to the last data row.
                FindSemesterRange(s, "1학기", sem1Start, sem1End)
                FindSemesterRange(s, "2학기", sem2Start, sem2End)
                sem1MaxP = DetectMaxPeriods(sem1Start, sem1End)
                sem2MaxP = DetectMaxPeriods(sem2Start, sem2End)
                ' 학교별로 토요일 수업 양식이 다를 수 있음.
                ' 토요일 열에 입력된 제일 마지막 교시 기준으로 토요양식 적용.
                sem1SatStart = DetectSaturdayEnd(s, sem1Start, sem1End)
                ' Each value is 0 (no Saturday classes) or in 5..8, and it also decides whether
                ' the template name gets "토요".
                sem2SatStart = DetectSaturdayEnd(s, sem2Start, sem2End)
            End If

            Try
                ' The wait form opens before HWP starts. InitHwp closes it itself if the
                ' automation object cannot be created.
                DevExpress.XtraSplashScreen.SplashScreenManager.ShowDefaultWaitForm("한글 변환 중...", "연간시간표를 변환하고 있습니다.")
                If Not InitHwp() Then Return

                ' The per-semester files are written here under one shared timestamp and deleted
                ' once the final document is saved.
                Dim os = Path.Combine(Me.basePath, "프로그램자료", "Temp")
                If Not Directory.Exists(os) Then Directory.CreateDirectory(os)
                Dim timeStamp = DateTime.Now.ToString("yyyy-MM-dd-HHmmss")
                Dim sem1Path As String = ""
                Dim sem2Path As String = ""

                ' ===== 1학기 처리 =====
                If export1Sem Then
                    ' 1학기 양식: 학자 표시 없음
                    Dim tplPath = If(weeklyStyle,
                        Path.Combine(Me.basePath, "프로그램자료", "연간시간표_주별.ssh"),
                        SelectTemplate(sem1MaxP, "1", sem1SatStart, has학자Time))
                    ' An early Return still runs the Finally block, which quits the hidden HWP
                    ' instance.
                    If String.IsNullOrEmpty(tplPath) OrElse Not File.Exists(tplPath) Then
                        CloseSplash()
                        EduMsg.Show("HWP 템플릿을 찾을 수 없습니다." & vbCrLf & tplPath, "연간시간표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                    Dim arg = hwp.Open(tplPath, "", "versionwarning:false")
                    If Not arg Then
                        CloseSplash()
                        EduMsg.Show("HWP 템플릿 열기 실패: " & tplPath, "연간시간표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End If
                    Try
                        ' Hides the document window while fields are filled; a failure only leaves
                        ' it visible.
                        hwp.XHwpWindows.Item(0).Visible = False
                    Catch
                    End Try
                    ' The Saturday columns are trimmed and merged in the template before
                    ' FillFields writes any field. Weekly style passes 0, so no Saturday fields
                    ' are filled.
                    If sem1SatStart > 0 AndAlso Not weeklyStyle Then ApplySaturdayForm(sem1SatStart)
                    FillFields("1학기", sem1MaxP, If(weeklyStyle, 0, sem1SatStart), sem1Start, sem1End, weeklyStyle)

                    sem1Path = Path.Combine(os, $"1학기연간시간표{timeStamp}.hwp")
                    ' Keeps the filled 1st-semester document as a temp file so it can be reopened
                    ' for the merged or single output.
                    hwp.SaveAs(sem1Path, "HWP", "")
                End If

                ' ===== 2학기 처리 =====
                If export2Sem Then
                    Dim semTplPath = If(weeklyStyle,
                        Path.Combine(Me.basePath, "프로그램자료", "연간시간표_주별2.ssh"),
                        SelectTemplate(sem2MaxP, "2", sem2SatStart, has학자Time))
                    If String.IsNullOrEmpty(semTplPath) OrElse Not File.Exists(semTplPath) Then
                        CloseSplash()
                        EduMsg.Show("HWP 2학기 템플릿을 찾을 수 없습니다." & vbCrLf & semTplPath, "연간시간표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                    Try
                        ' Updating the wait-form text is cosmetic, so any error is ignored.
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("2학기 시간표를 변환하고 있습니다.")
                    Catch
                    End Try

                    Dim arg2 = hwp.Open(semTplPath, "", "versionwarning:false")
                    If Not arg2 Then
                        CloseSplash()
                        EduMsg.Show("HWP 2학기 템플릿 열기 실패", "연간시간표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End If
                    Try
                        hwp.XHwpWindows.Item(0).Visible = False
                    Catch
                    End Try
                    If sem2SatStart > 0 AndAlso Not weeklyStyle Then ApplySaturdayForm(sem2SatStart)
                    FillFields("2학기", sem2MaxP, If(weeklyStyle, 0, sem2SatStart), sem2Start, sem2End, weeklyStyle)

                    sem2Path = Path.Combine(os, $"2학기연간시간표{timeStamp}.hwp")
                    hwp.SaveAs(sem2Path, "HWP", "")
                End If

                ' ===== 학년-반별 통합 문서 저장 =====
                Dim os2 = Path.Combine(Me.basePath, "한글출력자료")
                If Not Directory.Exists(os2) Then Directory.CreateDirectory(os2)

                Dim resultPath As String

                ' The merged branch needs both temp files. Otherwise the single semester that was
                ' produced is reopened and saved under its own name.
                If export1Sem AndAlso export2Sem AndAlso sem1Path <> "" AndAlso sem2Path <> "" Then
                    ' 1학기+2학기 모두: 합본 저장
                    Try
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("1학기+2학기 합본 중...")
                    Catch
                    End Try
                    ' Reopens the 1st-semester temp file, moves to its end and appends the
                    ' 2nd-semester file. The Keep flags are set to 1 for section, character and
                    ' paragraph shapes.
                    hwp.Open(sem1Path, "HWP", "versionwarning:false")
                    Try : hwp.XHwpWindows.Item(0).Visible = False : Catch : End Try

                    Dim actInsert = hwp.CreateAction("MoveDocEnd")
                    actInsert.Run()
                    ' An insert failure is swallowed, so the saved result would then contain only
                    ' the 1st semester.
                    Try
                        With CType(hwp.HParameterSet.HInsertFile, HwpObjectLib.HInsertFile)
                            hwp.HAction.GetDefault("InsertFile", .HSet)
                            .filename = sem2Path
                            .KeepSection = CType(1, UShort)
                            .KeepCharshape = CType(1, UShort)
                            .KeepParashape = CType(1, UShort)
                            hwp.HAction.Execute("InsertFile", .HSet)
                        End With
                    Catch
                    End Try

                    ' Example: thak 3, banLabel "1반", weekly style gives "3학년 1반
                    ' 연간시간표(주별)(<timestamp>).hwp" in the output folder.
                    resultPath = Path.Combine(os2, $"{Me.thak}학년 {Me.banLabel} 연간시간표{If(weeklyStyle, "(주별)", "")}({timeStamp}).hwp")
                ElseIf export1Sem AndAlso sem1Path <> "" Then
                    hwp.Open(sem1Path, "HWP", "versionwarning:false")
                    Try : hwp.XHwpWindows.Item(0).Visible = False : Catch : End Try
                    resultPath = Path.Combine(os2, $"{Me.thak}학년 {Me.banLabel} 1학기연간시간표{If(weeklyStyle, "(주별)", "")}({timeStamp}).hwp")
                ElseIf export2Sem AndAlso sem2Path <> "" Then
                    hwp.Open(sem2Path, "HWP", "versionwarning:false")
                    Try : hwp.XHwpWindows.Item(0).Visible = False : Catch : End Try
                    resultPath = Path.Combine(os2, $"{Me.thak}학년 {Me.banLabel} 2학기연간시간표{If(weeklyStyle, "(주별)", "")}({timeStamp}).hwp")
                Else
                    ' Reached when neither semester flag is set or no temp file was produced.
                    CloseSplash()
                    EduMsg.Show("변환할 데이터가 없습니다.", "연간시간표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                hwp.SaveAs(resultPath, "HWP", "")

                ' PDF 저장 (동일 경로 같은 파일명, 확장자만 .pdf)
                Try
                    ' The PDF takes the same name with .pdf. A failed PDF save does not stop the
                    ' HWP result.
                    Dim pdfPath = resultPath.Replace(".hwp", ".pdf")
                    hwp.SaveAs(pdfPath, "PDF", "")
                Catch
                End Try

                ' Temp 파일 정리
                Try
                    ' The temp files are no longer needed because the result was saved under its
                    ' own path.
                    If sem1Path <> "" AndAlso File.Exists(sem1Path) Then File.Delete(sem1Path)
                    If sem2Path <> "" AndAlso File.Exists(sem2Path) Then File.Delete(sem2Path)
                Catch
                End Try

                CloseSplash()

                ' HWP 창 표시 + 미리보기
                Try
                    ' The window is made visible again, and the same hwp instance is passed to the
                    ' viewer to show the saved file.
                    hwp.XHwpWindows.Item(0).Visible = True
                    Dim viewer = New DevExpress.WindowsMailClient.Win.Forms.HwpViewerForm()
                    viewer.InitHwp(hwp)
                    viewer.OpenFile(resultPath)
                    viewer.Show()
                Catch
                End Try

                ' Clearing the field here keeps the Finally block from quitting the instance the
                ' viewer now uses.
                hwp = Nothing

            Catch ex As Exception
                ' Any unexpected error closes the wait form and shows the message; cleanup still
                ' runs in Finally.
                CloseSplash()
                EduMsg.Show("한글 변환 오류: " & ex.Message, "연간시간표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' Not handed to the viewer: close the hidden instance.
                If hwp IsNot Nothing Then
                    ' Quit is attempted first, then the COM reference is released, each ignoring
                    ' its own failure.
                    Try : hwp.Quit() : Catch : End Try
                    Try : System.Runtime.InteropServices.Marshal.ReleaseComObject(hwp) : Catch : End Try
                    hwp = Nothing
                End If
            End Try
        End Sub

        ' ===== 양식 선택 =====
        ' ssh 파일명으로 직접 지정
        ' "연간시간표" + ("8" | "7" | 6교시는 없음) + ("-2" if 2학기) + ("토요" if 토요일수업있음) + ("-융" if 학자시간있음+2학기) + ".ssh"
        Private Function SelectTemplate(periods As Integer, semSuffix As String, satEndClass As Integer, hakja As Boolean) As String
            ' Instance wrapper that supplies this exporter's basePath to the shared name builder.
            Return SelectTemplate(basePath, periods, semSuffix, satEndClass, hakja)
        End Function

        ''' <summary>
        ''' Builds the template name from parts. Example: periods 7, sem "2", Saturday end 6, hakja
        ''' True gives "연간시간표7-2토요-융.ssh", or "연간시간표7-2토요.ssh" if that file is missing. Any period
        ''' count below 7 adds no digit. The fallback path is returned even if it also does not
        ''' exist, so Export checks File.Exists itself.
        ''' </summary>
        Private Shared Function SelectTemplate(basePath As String, periods As Integer, semSuffix As String, satEndClass As Integer, hakja As Boolean) As String
            Dim idx As New System.Text.StringBuilder("연간시간표")
            If periods >= 8 Then
                idx.Append("8")
            ElseIf periods = 7 Then
                idx.Append("7")
            End If
            ' 6교시: suffix 없음
            Dim is2 As Boolean = (semSuffix = "2")
            If is2 Then idx.Append("-2")
            ' Only whether Saturday classes exist matters for the name, not which period they end
            ' on.
            If satEndClass > 0 Then idx.Append("토요")
            '학자시간(융합양식)은 2학기에만 사용
            If is2 AndAlso hakja Then idx.Append("-융")
            idx.Append(".ssh")
            Dim tplPath = Path.Combine(basePath, "프로그램자료", idx.ToString())
            ' -융 양식 없으면 -융 없는 양식으로 폴백
            If Not File.Exists(tplPath) AndAlso is2 AndAlso hakja Then
                tplPath = Path.Combine(basePath, "프로그램자료", idx.ToString().Replace("-융", ""))
            End If
            Return tplPath
        End Function

        ' ===== 양식 고르기 전수 점검 =====
        ' (교시·학기·토요·학자) 조합별로 어떤 양식이 골라지는지,
        ' 파일이 있는지 리포트한다.
        Public Shared Function CheckAllTemplates(basePath As String) As String
            ' Runs SelectTemplate for every combination Export can produce and reports which files
            ' exist. The report lists the distinct names needed and the .ssh files in the folder
            ' that no combination picks.
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine("연간시간표 양식 고르기 전수 점검")
            sb.AppendLine("양식 폴더: " & Path.Combine(basePath, "프로그램자료"))
            sb.AppendLine(New String("-"c, 78))
            sb.AppendLine("교시  학기  토요  학자  →  고른 양식                          있음")

            Dim okCount As Integer = 0
            Dim missCount As Integer = 0
            Dim needed As New SortedSet(Of String)()   ' 실제로 필요한(쓰이는) 양식들

            For Each periods In New Integer() {6, 7, 8}
                For Each sem In New String() {"1", "2"}
                    ' 0 and 5..8 are exactly the values DetectSaturdayEnd can return. Since 5..8
                    ' all yield the same name, the needed set removes the duplicates.
                    For Each sat In New Integer() {0, 5, 6, 7, 8}
                        ' 1학기는 학자 표시 없는 양식만 사용
                        For Each hakja In New Boolean() {False, True}
                            ' With the 1st-semester hakja cases skipped, the loop visits 3 × 2 × 5
                            ' + 3 × 5 = 45 combinations.
                            If sem = "1" AndAlso hakja Then Continue For
                            Dim tplPath = SelectTemplate(basePath, periods, sem, sat, hakja)
                            Dim exists = File.Exists(tplPath)
                            If exists Then okCount += 1 Else missCount += 1
                            needed.Add(Path.GetFileName(tplPath))
                            sb.AppendLine($"{periods,-5} {sem & "학기",-5} {If(sat = 0, "-", sat.ToString),-5} {If(hakja, "융", "-"),-5}  →  {Path.GetFileName(tplPath),-36} {If(exists, "O", "✗ 없음")}")
                        Next
                    Next
                Next
            Next

            sb.AppendLine(New String("-"c, 78))
            sb.AppendLine($"조합 {okCount + missCount}개 중 있음 {okCount} · 없음 {missCount}")
            sb.AppendLine($"실제로 쓰이는 양식 {needed.Count}종:")
            For Each n In needed
                sb.AppendLine("  " & n)
            Next

            ' 폴더에 있지만 안 쓰이는 양식
            Try
                Dim notUsed As New SortedSet(Of String)()
                ' If the template folder is missing, the exception is swallowed and this section
                ' is left out of the report.
                For Each f In Directory.GetFiles(Path.Combine(basePath, "프로그램자료"), "연간시간표*.ssh")
                    Dim fn = Path.GetFileName(f)
                    If Not needed.Contains(fn) Then notUsed.Add(fn)
                Next
                sb.AppendLine($"폴더에 있으나 안 쓰이는 양식 {notUsed.Count}종:")
                For Each n In notUsed
                    sb.AppendLine("  " & n)
                Next
            Catch
            End Try

            Return sb.ToString()
        End Function

        ' ===== 토요일 수업 마지막 교시 감지 =====
        ' 토요일 열(58~65) 중 입력값이 있는 마지막 열의 순번, 최소 5
        Private Function DetectSaturdayEnd(s As SheetView, startRow As Integer, endRow As Integer) As Integer
            ' Scans columns 58–65 over the visible rows of the range and keeps the 1-based offset
            ' of the rightmost column that has any text. Example: text only in columns 58 and 60
            ' gives offset 3, returned as 5. Text in column 64 gives 7.
            Dim lastFilledOffset As Integer = 0
            For off As Integer = 0 To 7
                Dim col = COL_SAT + off
                ' A narrower sheet ends the scan early, so only the existing Saturday columns
                ' count.
                If col >= s.ColumnCount Then Exit For

                For r As Integer = startRow To endRow
                    If Not s.Rows(r).Visible Then Continue For
                    If SafeGetText(s, r, col) <> "" Then
                        lastFilledOffset = off + 1
                        ' One filled cell is enough for this column. The outer loop continues so a
                        ' later column can raise the offset.
                        Exit For
                    End If
                Next
            Next
            If lastFilledOffset = 0 Then Return 0    ' 토요수업 없음
            Return Math.Max(5, lastFilledOffset)
        End Function


        ''' <summary>
        ''' True when a summary column headed "학자", "학교자율" or "학자시간" has a positive number in row 7.
        ''' Any error yields False.
        ''' </summary>
        Private Function Has학자시간() As Boolean
            Try
                If sumSheet Is Nothing OrElse sumSheet.ColumnCount <= 1 Then Return False
                For sc = 1 To sumSheet.ColumnCount - 1
                    Dim subj As String = ""
                    Try : subj = If(sumSheet.Cells(0, sc).Value, "").ToString().Trim() : Catch : End Try
                    If subj <> "학자" AndAlso subj <> "학교자율" AndAlso subj <> "학자시간" Then Continue For
                    If ParseInt(SumCell(7, sc)) > 0 Then Return True
                Next
            Catch
            End Try
            Return False
        End Function

        ' ===== 토요일 수업 양식 적용: 종료 교시 이후 토요일 열 삭제 후 남은 칸을 합쳐 "토" 표시 =====
        Private Sub ApplySaturdayForm(satEndClass As Integer)
            If satEndClass <= 0 Then Return
            Try
                For n = 8 To satEndClass + 1 Step -1
                    Dim delField = "토요일" & n.ToString()
                    Try
                        ' A missing column field is skipped, so a template with fewer Saturday
                        ' columns still works.
                        If hwp.FieldExist(delField) Then
                            hwp.MoveToField(delField, False, True, False)
                            RunAction("TableCellBlockExtendAbs")
                            Dim act1 = hwp.CreateAction("TableDeleteColumn")
                            Dim set1 = hwp.CreateSet("TableDeleteLine")
                            set1.SetItem("Type", 1)
                            act1.Execute(set1)
                        End If
                    Catch
                    End Try
                Next
                If hwp.FieldExist("토요일") Then
                    hwp.MoveToField("토요일", False, True, False)
                    RunAction("TableCellBlockExtendAbs")
                    For i = 1 To satEndClass - 1
                        RunAction("TableRightCell")
                    Next
                    RunAction("TableMergeCell")
                    SafePutField("토요일", "토")
                End If
            Catch
            End Try
        End Sub

        ' ===== HWP 초기화 =====
        Private Function InitHwp() As Boolean
            Try
                ' Creates the HWP automation object by ProgID. If it is unavailable, the user sees
                ' a message and Export stops.
                hwp = CreateObject("HWPFrame.HwpObject", "")
            Catch ex As Exception
                CloseSplash()
                EduMsg.Show("한글(HWP) 2020 이상이 필요합니다." & vbCrLf & ex.Message, "연간시간표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
            Try
                ' Failures here are ignored, and the export continues without this module.
                hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample")
            Catch
            End Try
            Try
                hwp.SetMessageBoxMode(&H10)
            Catch
            End Try
            Return True
        End Function

        ' ===== 최대 교시 자동 감지 (7·8교시 열 입력 여부) =====
        Private Function DetectMaxPeriods(startRow As Integer, endRow As Integer) As Integer
            If fp1.Sheets.Count = 0 OrElse fp1.ActiveSheet Is Nothing Then Return 6
            Dim s = fp1.ActiveSheet
            If endRow < startRow Then Return 6
            ' 8교시 체크 (각 요일 오프셋 7)
            Dim has7 = False
            For Each d In dayStarts
                Dim col = d + 7
                If col >= s.ColumnCount Then Continue For
                For r = startRow To endRow
                    Dim v = SafeGetText(s, r, col)
                    If v <> "" Then has7 = True : Exit For
                Next
                If has7 Then Exit For
            Next
            If has7 Then Return 8
            ' 7교시 체크 (각 요일 오프셋 6)
            Dim has6 = False
            For Each d In dayStarts
                Dim col = d + 6
                If col >= s.ColumnCount Then Continue For
                For r = startRow To endRow
                    Dim v = SafeGetText(s, r, col)
                    If v <> "" Then has6 = True : Exit For
                Next
                If has6 Then Exit For
            Next
            If has6 Then Return 7
            Return 6
        End Function

        ' ===== 필드 채우기 =====
        Private Sub FillFields(semester As String, periods As Integer,
                               satEndClass As Integer,
                               startRow As Integer, endRow As Integer,
                               Optional weeklyStyle As Boolean = False)
            ' Field numbers are assigned in a fixed order: left columns 01–03, Monday–Friday
            ' periods 1–6 as 04–33, Saturday periods from 34, then the remark field 34 or 42, and
            ' periods 7 and 8 as 71–75 and 81–85.
            If fp1.Sheets.Count = 0 OrElse fp1.ActiveSheet Is Nothing Then Return
            Dim s = fp1.ActiveSheet
            If endRow < startRow Then Return
            Dim 열목록 As New List(Of Integer)
            ' 열 배치: 좌측열 + 월~금 1~6교시
            ' 좌측열: 1(주), 2(기간), 5(수업일수)
            열목록.AddRange(leftCols)
            '   dayStarts = 8,18,28,38,48, 요일별 1~6교시
            For Each d In dayStarts                                    '  월,화,수,목,금
                ' Only periods 1–6 go here. Periods 7 and 8 use their own numbers below, so the
                ' 34/42 remark slots do not shift.
                For i = 0 To 5                                         '  1,2,3,4,5,6
                    열목록.Add(d + i)
                Next
            Next

            Dim fc = 0     ' 양식 필드 번호

            ' 좌측열 + 월~금 (1교시~6교시)
            For Each col In 열목록
                ' fc increases by one per column, so the list order defines the field number. For
                ' example, Tuesday period 1 (column 18) is the 10th entry and gets field 10.
                fc = fc + 1
                FillColumn(s, col, fc, startRow, endRow)
            Next

            '  토: 토요양식에서만 사용, weeklyStyle(주별)에서는 satEndClass = 0
            If satEndClass > 0 Then
                ' Example: satEndClass 6 fills columns 58–63 into fields 34–39.
                For i As Integer = 0 To satEndClass - 1
                    fc = fc + 1
                    FillColumn(s, COL_SAT + i, fc, startRow, endRow)
                Next
            End If

            '  비고
            FillColumn(s, COL_BIGO, If(satEndClass > 0, BIGO_SLOT_SAT, BIGO_SLOT_WEEKDAY), startRow, endRow)

            ' ===== 7·8교시: 필드 번호 71~75, 81~85 =====
            If periods >= 7 Then
                ' Resetting fc lets the 7th-period columns (offset 6) take 71 for Monday through
                ' 75 for Friday.
                fc = 70
                For Each d In dayStarts
                    fc = fc + 1
                    FillColumn(s, d + 6, fc, startRow, endRow)
                Next
            End If
            If periods >= 8 Then
                fc = 80
                For Each d In dayStarts
                    fc = fc + 1
                    FillColumn(s, d + 7, fc, startRow, endRow)
                Next
            End If

            ' ===== 공통 필드 =====
            SafePutField("년학기", String.Format("{0}학년도 {1}", Me.tyear, semester))
            ' Fills the header fields with the year plus semester, and with school, grade and
            ' class label.
            SafePutField("학반이름", String.Format("{0} {1}학년 {2} ", Me.schoolName, Me.thak, Me.banLabel))

            ' ===== 주별 양식: 1~24행의 주 번호 뒤에 "주" 표시 =====
            If weeklyStyle Then
                ' Weekly templates label up to 24 rows. Field "ww01" holds the week number from
                ' the first left column, so a row whose value is "3" becomes "3주". Empty fields
                ' are left alone.
                For w As Integer = 1 To 24
                    Dim wf = w.ToString("D2") & "01"
                    Try
                        If hwp.FieldExist(wf) Then
                            Dim val = hwp.GetFieldText(wf)
                            If Trim(If(val, "")) <> "" Then
                                SafePutField(wf, Trim(val) & "주")
                            End If
                        End If
                    Catch
                    End Try
                Next
            Else
                ' ===== 빈 행 + 집계(사후처리) =====
                DeleteEmptyRows(CountFilledRows(s, startRow, endRow))
                ' Summary statistics and school-day rows exist only on the 2nd-semester form.
                If semester = "2학기" Then FillSisuStats(s, startRow, endRow)
                StretchTimetable()
            End If
        End Sub

        ''' <summary>
        ''' Works only when the filled document fits on one page. It selects the table from field
        ''' "0102" down and grows the rows up to 15 times. When a step pushes the document onto a
        ''' second page, that step is undone and the loop stops.
        ''' </summary>
        Private Sub StretchTimetable()
            '1쪽에 다 채우면 적당히 늘림
            Try
                Dim startPage = 1
                Try : startPage = hwp.PageCount : Catch : End Try
                ' A document already past one page is left unchanged.
                If startPage <> 1 Then Return

                ' '0102' 필드 위치 기준으로 표를 늘린다.
                If Not hwp.FieldExist("0102") Then Return
                hwp.MoveToField("0102", False, True, False)
                RunAction("TableCellBlockExtendAbs")
                RunAction("TableColPageDown")
                '최대 15번 시도
                For i As Integer = 1 To 15
                    RunAction("TableResizeDown")
                    ' 페이지 수 변화 확인
                    Dim currentPage As Integer = startPage
                    Try
                        currentPage = hwp.PageCount
                    Catch
                    End Try

                    If currentPage > startPage Then
                        ' 페이지가 넘어가면 1단계 되돌림
                        RunAction("TableResizeUp")
                        Exit For
                    End If
                Next
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Gives each subject the two-digit suffix of its statistics field for the grade band: 1–2,
        ''' 3–4, or 5 and above. Example: grade 5 수학 → "04", so its total goes to field "8404".
        ''' Aliases such as "계" and "총계" share one suffix.
        ''' </summary>
        Private Function SubjectSuffixMap() As Dictionary(Of String, String)
            Dim m As New Dictionary(Of String, String)
            If thak <= 2 Then
                m("국어") = "01" : m("수학") = "02"
                m("바생") = "03" : m("바른생활") = "03"
                m("슬생") = "04" : m("슬기로운생활") = "04"
                m("즐생") = "05" : m("즐거운생활") = "05"
                m("창체") = "06" : m("학자") = "07" : m("학자시간") = "07"
                m("총계") = "08" : m("계") = "08"
            ElseIf thak <= 4 Then
                m("국어") = "01" : m("사회") = "02" : m("도덕") = "03"
                m("수학") = "04" : m("과학") = "05"
                m("체육") = "07" : m("음악") = "08" : m("미술") = "09"
                m("영어") = "10" : m("창체") = "11"
                m("총계") = "13" : m("계") = "13"
            Else
                m("국어") = "01" : m("사회") = "02" : m("도덕") = "03"
                m("수학") = "04" : m("과학") = "05" : m("실과") = "06"
                m("체육") = "07" : m("음악") = "08" : m("미술") = "09"
                m("영어") = "10" : m("창체") = "11"
                m("총계") = "13" : m("계") = "13"
            End If
            Return m
        End Function

        '2학기 집계, 학년도시수, 수업일수 기입
        Private Sub FillSisuStats(s As SheetView, startRow As Integer, endRow As Integer)
            Try
                If sumSheet IsNot Nothing AndAlso sumSheet.ColumnCount > 1 Then
                    Dim map = SubjectSuffixMap()
                    For sc = 1 To sumSheet.ColumnCount - 1
                        Dim subj As String = ""
                        Try : subj = If(sumSheet.Cells(0, sc).Value, "").ToString().Trim() : Catch : End Try
                        ' Every header beginning with "창체" maps to the single 창체 suffix.
                        If subj.StartsWith("창체") Then subj = "창체"
                        If subj = "" OrElse Not map.ContainsKey(subj) Then Continue For
                        Dim sfx = map(subj)
                        Dim total = SumCell(1, sc)
                        Dim annemu = SumCell(4, sc)
                        Dim gyegw = SumCell(7, sc)
                        Dim 수학시 = SumCell(9, sc)
                        Dim c10 = ParseInt(SumCell(10, sc))
                        SafePutField("84" & sfx, total)
                        SafePutField("85" & sfx, annemu)
                        SafePutField("86" & sfx, gyegw)
                        SafePutField("83" & sfx, 수학시)
                        Dim iPar = ParseInt(수학시)
                        ' Field 81 is row 9 minus row 10, left blank when row 9 is blank. Example:
                        ' row 9 "102", row 10 "-2" gives 104. Field 82 shows "-2"; it would show
                        ' "+3" for 3, and "." for 0.
                        SafePutField("81" & sfx, If(iPar = 0 AndAlso 수학시 = "", "", (iPar - c10).ToString()))
                        SafePutField("82" & sfx, If(c10 = 0, ".", If(c10 > 0, "+", "") & c10.ToString()))
                    Next
                End If

                Dim total수업일수 = SumSchoolDays() ' 수업일수 합
                Dim 학년도수업일수 = "수업일수1" ' 양식에서 학년도 수업일수 필드명
                Dim rows학년도수업일수 As String() = {} ' 양식에서 삭제할 수업일수 행 필드명
                ' The grade picks which school-day field is kept and filled. The other two pairs
                ' of rows are deleted from the table.
                If thak <= 2 Then
                    학년도수업일수 = If(thak = 1, "수업일수1", "수업일수2")
                    rows학년도수업일수 = If(thak = 1,
                                        {"수업일수36", "수업일수3366", "수업일수34", "수업일수3344", "수업일수2", "수업일수22"},
                                        {"수업일수36", "수업일수3366", "수업일수34", "수업일수3344", "수업일수1", "수업일수11"})
                ElseIf thak <= 4 Then
                    학년도수업일수 = "수업일수34"
                    rows학년도수업일수 = {"수업일수36", "수업일수3366", "수업일수2", "수업일수22", "수업일수1", "수업일수11"}
                Else
                    학년도수업일수 = "수업일수36"
                    rows학년도수업일수 = {"수업일수2", "수업일수22", "수업일수1", "수업일수11", "수업일수34", "수업일수3344"}
                End If

                ' 해당 학년이 아닌 수업일수 행 삭제
                For Each 행필드 In rows학년도수업일수
                    Try
                        If hwp.FieldExist(행필드) Then
                            hwp.MoveToField(행필드, False, True, False)
                            ' Deleting the row that contains the field removes that grade band's
                            ' line from the form.
                            hwp.Run("TableDeleteRow")
                        End If
                    Catch
                    End Try
                Next

                SafePutField(학년도수업일수, total수업일수.ToString())
                Dim holidayDays = 0, eventDays = 0
                CountDayTypes(holidayDays, eventDays)
                SafePutField("휴일수", holidayDays.ToString())
                SafePutField("행사일", eventDays.ToString())
                ' Class-activity days are the total school days minus days with an event tag.
                SafePutField("교과활동", (total수업일수 - eventDays).ToString())

            Catch
            End Try
        End Sub

        ' Spread 셀 태그로 휴일·행사일 수 세기 (월~금)
        Private Sub CountDayTypes(ByRef holidayDays As Integer, ByRef eventDays As Integer)
            ' Scans every visible data row of the whole sheet, not one semester's range. It counts
            ' each weekday of a row at most once: as a holiday if any of its period cells has the
            ' tag "holiday", otherwise as an event if any has "event". A day tagged with both
            ' counts only as a holiday.
            holidayDays = 0 : eventDays = 0
            Try
                If fp1.Sheets.Count = 0 OrElse fp1.ActiveSheet Is Nothing Then Return
                Dim s = fp1.ActiveSheet
                Dim lastDataRow = GetLastDataRow(s)
                ' At least 6 period columns per day are checked. Example: maxPeriods 8 also checks
                ' offsets 6 and 7.
                Dim periods = Math.Max(Me.maxPeriods, 6)  ' 교시 기준

                For r = 2 To lastDataRow
                    If Not s.Rows(r).Visible Then Continue For
                    Dim rt = If(s.Cells(r, 0).Tag, "").ToString()
                    If rt = "sem2_separator" OrElse rt = "summary" Then Continue For

                    For Each c In dayStarts
                        Dim isHoliday = False
                        Dim isEvent = False

                        ' 그날의 아무 셀이라도 holiday/event 태그면 그날 전체를 1회로 카운트
                        For pi = 0 To periods - 1
                            Dim col = c + pi
                            If col >= s.ColumnCount Then Exit For
                            Dim tag = If(s.Cells(r, col).Tag, "").ToString()
                            If tag = "holiday" Then isHoliday = True
                            If tag = "event" Then isEvent = True
                        Next

                        If isHoliday Then
                            holidayDays += 1
                        ElseIf isEvent Then
                            eventDays += 1
                        End If
                    Next
                Next
            Catch
            End Try
        End Sub

        ' 시수 집계 시트 셀을 Row,Col 로 읽기
        Private Function SumCell(r As Integer, c As Integer) As String
            ' Returns "" for a Nothing sheet, an out-of-range cell, an empty value or any error,
            ' so callers never get Nothing.
            Try
                If sumSheet Is Nothing OrElse r >= sumSheet.RowCount OrElse c >= sumSheet.ColumnCount Then Return ""
                Dim v = sumSheet.Cells(r, c).Value
                Return If(v Is Nothing, "", v.ToString().Trim())
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Removes "+" before parsing, so "+3" → 3. Any non-numeric text gives 0. The callers pass
        ''' results of SumCell or SafeGetText, which are never Nothing.
        ''' </summary>
        Private Function ParseInt(sv As String) As Integer
            Dim i As Integer
            If Integer.TryParse(sv.Replace("+", "").Trim(), i) Then Return i
            Return 0
        End Function

        ''' <summary>
        ''' Adds column 5 over every visible data row from row 2, skipping the separator and summary
        ''' rows. Non-numeric cells add 0.
        ''' </summary>
        Private Function SumSchoolDays() As Integer
            Dim total = 0
            Try
                If fp1.Sheets.Count = 0 OrElse fp1.ActiveSheet Is Nothing Then Return 0
                Dim s = fp1.ActiveSheet
                Dim lastDataRow = GetLastDataRow(s)
                For r = 2 To lastDataRow
                    If Not s.Rows(r).Visible Then Continue For
                    Dim rt = If(s.Cells(r, 0).Tag, "").ToString()
                    If rt = "sem2_separator" OrElse rt = "summary" Then Continue For
                    total += ParseInt(SafeGetText(s, r, 5))
                Next
            Catch
            End Try
            Return total
        End Function

        ''' <summary>
        ''' Counts rows with the same filter as FillColumn, so the result equals the last row prefix
        ''' written. Rows with no cell text are still counted.
        ''' </summary>
        Private Function CountFilledRows(s As SheetView, startRow As Integer, endRow As Integer) As Integer
            Dim cnt As Integer = 0
            For r = startRow To endRow
                If Not s.Rows(r).Visible Then Continue For
                Dim rt = If(s.Cells(r, 0).Tag, "").ToString()
                If rt = "sem2_separator" OrElse rt = "summary" Then Continue For
                cnt += 1
            Next
            Return cnt
        End Function

        ''' <summary>
        ''' Checks template rows after the filled ones, for example 19 to 60 when 18 rows were
        ''' filled. It stops at the first row whose "pp02" field does not exist. A row is deleted
        ''' only if its "pp02" text is blank, found through its "pp01" field.
        ''' </summary>
        Private Sub DeleteEmptyRows(filledRows As Integer)
            Try
                For r = filledRows + 1 To 60
                    Dim pp As String = r.ToString("D2")
                    Dim f02 = pp & "02"
                    Dim hasF02 As Boolean = False
                    Try : hasF02 = hwp.FieldExist(f02) : Catch : End Try
                    If Not hasF02 Then Exit For
                    Dim st As String = "" : Try : st = hwp.GetFieldText(f02) : Catch : End Try
                    If Trim(st) = "" Then
                        Try
                            hwp.MoveToField(pp & "01", False, True, False)
                            hwp.Run("TableDeleteRow")
                        Catch
                        End Try
                    End If
                Next
            Catch
            End Try
        End Sub

        ' 시간표의 한 열 채우기
        ' 필드명 = 데이터 행 순번(2자리) & 뒤필드(2자리), 예: 18번째 행, 뒤필드 7 → "1807"
        Private Sub FillColumn(s As SheetView, col As Integer, 뒤필드 As Integer, startRow As Integer, endRow As Integer)
            ' The field prefix counts only visible rows that are neither separator nor summary, so
            ' prefixes stay contiguous. Example: range 31–34 with row 33 hidden writes rows 31, 32
            ' and 34 as 01, 02 and 03.
            If col >= s.ColumnCount Then Return
            Dim post As String = 뒤필드.ToString("D2")
            Dim dr As Integer = 0
            For r As Integer = startRow To endRow
                If Not s.Rows(r).Visible Then Continue For
                Dim rt = If(s.Cells(r, 0).Tag, "").ToString()
                If rt = "sem2_separator" OrElse rt = "summary" Then Continue For
                dr += 1                         ' 실제 데이터 순번(01, 02, ...)
                Dim pre As String = dr.ToString("D2")
                Dim fieldName As String = pre & post        ' 예: 1807 = 행"18" + 뒤필드"07"
                ' Each cell's value is written first and its colour copied second, because
                ' formatting moves to that same field.
                Dim val As String = Resolve창체(SafeGetText(s, r, col), r, col)
                SafePutField(fieldName, val)
                ApplyCellFormatting(s, r, col, fieldName)
            Next
        End Sub

        ''' <summary>
        ''' Only a cell whose trimmed text is "창" is rewritten. The area stored for "row_col" is
        ''' used when it is "자", "동" or "진", and every other case becomes "자".
        ''' </summary>
        Private Function Resolve창체(v As String, row As Integer, col As Integer) As String
            If v Is Nothing Then Return ""
            If v.Trim() <> "창" Then Return v
            ' '창' → changcheAreaMap에서 영역 조회
            Dim area As String = Nothing
            If changcheMap IsNot Nothing AndAlso changcheMap.TryGetValue($"{row}_{col}", area) Then
                ' '자','동','진' 만 반환
                If area = "자" OrElse area = "동" OrElse area = "진" Then Return area
            End If
            Return "자"
        End Function

        ''' <summary>
        ''' Red text or a "holiday" tag makes the HWP cell red, bold, embossed and shaded; blue text
        ''' makes it blue and bold. Both the named colour and the FromArgb form are compared because
        ''' .NET Color equality also compares whether a colour is named, so Color.Red differs from
        ''' FromArgb(255, 0, 0).
        ''' </summary>
        Private Sub ApplyCellFormatting(s As SheetView, row As Integer, col As Integer, fieldName As String)
            Try
                Dim fc As System.Drawing.Color = s.Cells(row, col).ForeColor
                Dim tag = If(s.Cells(row, col).Tag, "").ToString()
                If fc = System.Drawing.Color.Red OrElse fc = System.Drawing.Color.FromArgb(255, 0, 0) OrElse tag = "holiday" Then
                    Dim bok = hwp.MoveToField(fieldName, False, True, False)
                    If bok Then
                        RunAction("TableCellBlock")
                        RunAction("CharShapeTextColorRed")
                        RunAction("CharShapeBold")
                        RunAction("CharShapeEmboss")
                        RunAction("TableCellShadeInc")
                    End If
                ElseIf fc = System.Drawing.Color.Blue OrElse fc = System.Drawing.Color.FromArgb(0, 0, 255) Then
                    Dim bok = hwp.MoveToField(fieldName, False, True, False)
                    If bok Then
                        RunAction("TableCellBlock")
                        RunAction("CharShapeTextColorBlue")
                        RunAction("CharShapeBold")
                    End If
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Splits the sheet at the first row from row 2 whose column-0 tag is "sem2_separator". The
        ''' 1st semester ends just above it, and the 2nd begins just below it and runs to the last
        ''' data row.
        ''' </summary>
        Private Sub FindSemesterRange(s As SheetView, semester As String, ByRef startRow As Integer, ByRef endRow As Integer)
            Dim sepRow = -1
            For r = 2 To s.RowCount - 1
                Dim t = If(s.Cells(r, 0).Tag, "").ToString()
                If t = "sem2_separator" Then sepRow = r : Exit For
            Next
            If sepRow < 0 Then
                startRow = 2 : endRow = GetLastDataRow(s) : Return
            End If
            If semester = "1학기" Then
                startRow = 2 : endRow = sepRow - 1
            Else
                startRow = sepRow + 1 : endRow = GetLastDataRow(s)
            End If
            ' Keeps the range at least one row long, for example when the separator sits directly
            ' on row 2.
            If endRow < startRow Then endRow = startRow
        End Sub

        Private Sub SafePutField(fieldName As String, value As String)
            ' Nothing becomes "". Any failure, such as a field missing from the template, is
            ' ignored so one field cannot stop the export.
            Try : hwp.PutFieldText(fieldName, If(value, "")) : Catch : End Try
        End Sub

        Private Sub RunAction(actionName As String)
            Try
                ' An action the template or HWP cannot run is skipped silently.
                Dim act = hwp.CreateAction(actionName)
                act.Run()
            Catch : End Try
        End Sub

        ''' <summary>
        ''' Returns trimmed text, or "" for out-of-range cells, empty values and errors, so callers
        ''' can compare with "" directly.
        ''' </summary>
        Private Function SafeGetText(s As SheetView, row As Integer, col As Integer) As String
            Try
                If row >= s.RowCount OrElse col >= s.ColumnCount Then Return ""
                Dim v = s.Cells(row, col).Value
                If v Is Nothing Then Return ""

                Return v.ToString().Trim()
            Catch
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Searches upward for the last row from row 2 where column 0, 1 or 2 has text. It returns
        ''' 1 when none is found, so loops starting at row 2 then run zero times.
        ''' </summary>
        Private Function GetLastDataRow(s As SheetView) As Integer
            For r = s.RowCount - 1 To 2 Step -1
                Dim 일무일교 = SafeGetText(s, r, 0)
                Dim 요일 = SafeGetText(s, r, 1)
                Dim 기간 = SafeGetText(s, r, 2)
                If 일무일교 = "" AndAlso 요일 = "" AndAlso 기간 = "" Then Continue For
                Return r
            Next
            Return 1
        End Function

        Private Sub CloseSplash()
            Try
                ' Closing is attempted even when no wait form is open, and the error is ignored.
                DevExpress.XtraSplashScreen.SplashScreenManager.CloseDefaultWaitForm()
            Catch
            End Try
        End Sub

    End Class
End Namespace
