' Moves curriculum spreadsheets (.ss7) between files, the server table TB_CURRI and the local
' master store, and adds diagnostic helpers for that path. PushWebFiles parses each chosen file's
' name into grade, semester, subject code and version. It extracts rows through
' ExtractRowsFromSs7, checks cell lengths against CurriColLimits, uploads with
' EduApiClient.CurriSave and can also store the sheet as local JSON. DumpSs7Structure and
' WebRoundTripTest write plain-text logs for inspecting file layout and a server-to-grid round
' trip. SyncRelatedAreasToCurri2ByIds loads stored JSON into a template sheet, patches three cells
' per edited row and saves the sheet back.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules
Partial Public Module CurriculumSeedBuilder


#Region " .ss7 → web DB. 최소 단위 — 고른 파일을 읽어 표준DB(TB_CURRI)에 올린다 "

    ''' <summary>
    ''' 고른 .ss7 파일을 앱의 추출 경로(<see cref="ExtractRowsFromSs7"/>)로 읽어
    ''' 서버 TB_CURRI(표준DB)에 그대로 올린다. 시드 .db·중간 산출물 없음.
    ''' 파일명에서 학년·학기·교과코드·버전을 파싱한다.
    ''' 성공/실패 건수를 리포트로 돌려준다.
    ''' </summary>
    Public Function PushWebFiles(paths As String(), year As String, Optional alsoLocal As Boolean = True) As String
        ' The whole report is built in memory, written to ss7push.log at the end and replaced on
        ' every call; only the one-line summary is returned to the caller.
        Dim sb As New StringBuilder()
        sb.AppendLine("=== PushWebFiles (고른 .ss7 → 표준DB TB_CURRI) ===")
        sb.AppendLine("시각  : " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
        sb.AppendLine("서버  : 표준DB(standard-db.example)")
        sb.AppendLine("year  : " & year & "   로컬마스터 동시반영: " & alsoLocal)
        sb.AppendLine()

        ' okCount counts files the server accepted, and totalRows sums the row counts CurriSave
        ' reports. Local-master failures are only logged and never change these counts.
        Dim okCount As Integer = 0
        Dim failCount As Integer = 0
        Dim totalRows As Integer = 0

        Dim reFile As New Regex("^(\d)(\d)학기(.)_(.+)$")      ' NM학기X_버전
        Dim reLegacy As New Regex("^(\d)(\d)학기([^_]+)$")     ' NM학기X (X=교과코드1글자)
        Try
            ' Each file is handled on its own. Every rejection logs a bracketed tag, adds one to
            ' failCount and moves on with Continue For, so one bad file never stops the rest.
            For Each p As String In paths
                Dim fileNameOnly As String = Path.GetFileNameWithoutExtension(p)
                sb.AppendLine("── " & p)
                If Not File.Exists(p) Then
                    failCount += 1 : sb.AppendLine("   [없음] 파일이 없습니다") : Continue For
                End If

                ' 파일명에서 학년·학기·교과코드·버전
                Dim grade As Integer = 0, halfStr As String = "", jCode As String = "", ver As String = ""
                ' The versioned form is tried first. For example "31학기국_2022" gives grade 3, half
                ' "1", code "국" and version "2022". Exactly one character must sit between "학기"
                ' and the underscore.
                Dim mf = reFile.Match(fileNameOnly)
                If mf.Success Then
                    grade = Integer.Parse(mf.Groups(1).Value)
                    halfStr = mf.Groups(2).Value
                    jCode = mf.Groups(3).Value
                    ver = mf.Groups(4).Value
                Else
                    Dim ml = reLegacy.Match(fileNameOnly)
                    ' The legacy form has no underscore, and its code must be a single character.
                    ' "31학기국" passes with version "기본", while "31학기국어" is rejected because group 3
                    ' has length 2. A name like "31학기국어_v" fails both patterns.
                    If Not ml.Success OrElse ml.Groups(3).Value.Length <> 1 Then
                        failCount += 1 : sb.AppendLine("   [이름] 규칙에 안 맞습니다") : Continue For
                    End If
                    grade = Integer.Parse(ml.Groups(1).Value)
                    halfStr = ml.Groups(2).Value
                    jCode = ml.Groups(3).Value
                    ver = "기본"
                End If

                ' The code "융" is stored and looked up as "학", so the subject name, the server key
                ' and the local key all use "학".
                If jCode = "융" Then jCode = "학"

                ' Only "1" maps to the first semester. Any other digit in that position, such as
                ' 3, becomes "2학기".
                Dim halfLabel As String = If(halfStr = "1", "1학기", "2학기")
                Dim jName As String = CurriculumSampleMigrator.GetSubjectFullName(jCode)
                sb.AppendLine("   갈래  : " & grade & "학년 " & halfLabel & " · " & jCode & "(" & jName & ") · " & ver)

                ' 앱의 추출 경로로 .ss7 → DataTable.
                Dim dt As DataTable = Nothing
                Try
                    ' A read exception is caught per file, so a corrupt .ss7 counts as one failure
                    ' instead of reaching the outer fatal handler.
                    dt = ExtractRowsFromSs7(p, jCode)
                Catch exRead As Exception
                    failCount += 1 : sb.AppendLine("   [오류] 읽기 실패: " & exRead.Message) : Continue For
                End Try
                ' An empty extraction is not uploaded, because saving zero rows would show up on
                ' the server as an empty set for that key.
                If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                    failCount += 1 : sb.AppendLine("   [내용없음] 추출 0행 — 올리지 않습니다") : Continue For
                End If

                ' 추출 경로의 사이드카(_gridRow)가 남아 있으면 여기서 제거 (DB에 새지 않도록).
                If dt.Columns.Contains("_gridRow") Then dt.Columns.Remove("_gridRow")

                ' This count is logged after the sidecar column is removed and is the figure later
                ' compared with the server's after-upload row count.
                sb.AppendLine("   추출  : " & dt.Rows.Count & "행")

                ' ── DB 칸 한도(CurriColLimits) 초과면 중단 ──
                Dim over As New List(Of String)
                ' For every column in CurriRowCols, the longest text in any row is measured and
                ' compared with that column's limit. DBNull reads as length 0. Every violation is
                ' gathered first, so the report lists all of them at once, for example
                ' "ju(812>500)".
                For Each col As String In DevExpress.WindowsMailClient.Win.Services.EduApiClient.CurriRowCols
                    Dim lim As Integer = CurriColLimits(col)
                    Dim mx As Integer = 0
                    For Each dr As DataRow In dt.Rows
                        Dim len As Integer = dr(col).ToString().Length
                        If len > mx Then mx = len
                    Next
                    If mx > lim Then over.Add(col & "(" & mx & ">" & lim & ")")
                Next
                ' One oversized column blocks the whole file. Nothing partial is sent, so the
                ' server copy stays as it was.
                If over.Count > 0 Then
                    failCount += 1
                    sb.AppendLine("   [중단] 칸 한도 초과 — " & String.Join(", ", over))
                    Continue For
                End If

                ' ── 서버 업로드 ──
                Dim before As Integer = -1
                Try
                    ' A read before saving records the existing row count for the same grade,
                    ' semester, code, version and year. A null tuple or table counts as 0. An
                    ' exception leaves -1, which the report prints as "?".
                    Dim chk = DevExpress.WindowsMailClient.Win.Services.EduApiClient.CurriGet(grade, halfLabel, jCode, ver, year)
                    before = If(chk Is Nothing OrElse chk.Item1 Is Nothing, 0, chk.Item1.Rows.Count)
                Catch
                End Try
                sb.AppendLine("   서버 전: " & If(before < 0, "?", before.ToString()) & "행")

                ' Uploader details go with the rows: a fixed label, the school and city from
                ' AppSettings (with null replaced by empty), and the machine name. A Nothing
                ' result is the only signal that the server did not accept the upload.
                Dim n As Integer? = DevExpress.WindowsMailClient.Win.Services.EduApiClient.CurriSave(grade, halfLabel, jCode, jName, ver, year, dt, "본사", If(AppSettings.gSchool, ""), If(AppSettings.gCity, ""), Environment.MachineName)

                If Not n.HasValue Then
                    failCount += 1 : sb.AppendLine("   [실패] 서버가 받지 않았습니다") : Continue For
                End If

                ' Success is counted once CurriSave returns a value, before the read-back check
                ' below. A mismatch afterwards is reported but not counted as a failure.
                okCount += 1 : totalRows += n.Value
                sb.AppendLine("   올림  : " & n.Value & "행")

                ' The server is read again after the upload. A matching row count prints a check
                ' mark. A differing count, or a failed read (-1), prints the warning mark.
                Dim after As Integer = -1
                Try
                    Dim chk2 = DevExpress.WindowsMailClient.Win.Services.EduApiClient.CurriGet(grade, halfLabel, jCode, ver, year)
                    after = If(chk2 Is Nothing OrElse chk2.Item1 Is Nothing, 0, chk2.Item1.Rows.Count)
                Catch
                End Try
                sb.AppendLine("   서버 후: " & If(after < 0, "?", after.ToString()) & "행" & If(after = dt.Rows.Count, "  ✓ 맞음", "  ⚠ 다름"))

                ' 로컬 마스터(원본 J)에도 같은 .ss7을 그대로 반영 — 서버와 로컬 같은 소스.
                If alsoLocal Then
                    Try
                        Dim tsp As New FpSpread()
                        ' The control is never shown. It only loads the file, and it is disposed
                        ' in the Finally below even when Open or serialization throws.
                        tsp.Visible = False : tsp.Size = New Size(100, 100)
                        Try
                            tsp.Open(p)
                            Dim json As String = CurriculumSampleMigrator.SpreadToJson(tsp)
                            ' A result of "{}" or anything under 20 characters is treated as empty
                            ' and skipped. The same 20-character threshold is used by
                            ' WebRoundTripTest when it checks the local master.
                            If json = "{}" OrElse json.Length < 20 Then
                                sb.AppendLine("   로컬  : 건너뜀(내용 없음)")
                            Else
                                ' The local save is keyed like the server upload (grade, semester
                                ' label, code, version, year) and tagged "ss7push" as its source.
                                LanleNixDb.Save교육과정원본(
                                    grade, halfLabel, jCode, jName, ver, year, json, "ss7push")
                                sb.AppendLine("   로컬  : 마스터 저장 " & json.Length & "자")
                            End If
                        Finally
                            ' A failure during Dispose is swallowed so it cannot hide the result
                            ' already logged for this file.
                            Try : tsp.Dispose() : Catch : End Try
                        End Try
                    Catch exLoc As Exception
                        sb.AppendLine("   로컬  : 실패 " & exLoc.Message)
                    End Try
                End If
                sb.AppendLine()
            Next
        Catch ex As Exception
            ' Only errors outside the per-file handlers reach here, and they end the loop for any
            ' remaining files. The summary is still written and returned with the counts reached
            ' so far.
            sb.AppendLine("[치명적 오류] " & ex.ToString())
        End Try

        Dim summary As String = "PushWebFiles — 성공 " & okCount & ", 실패 " & failCount & ", 총 " & totalRows & "행"
        sb.AppendLine(summary)
        Try
            ' The log is written as UTF-8 with a byte-order mark. A write failure is ignored, so
            ' the summary is returned either way.
            File.WriteAllText(Path.Combine(Application.StartupPath, "ss7push.log"), sb.ToString(), New UTF8Encoding(True))
        Catch
        End Try
        Return summary
    End Function

#End Region


#Region " 앱에 이식한 교육과정 6열 로직 — 흡수(교과리본 DB 편집 ↔ 교육과정과 연동) "

    ' ── 교육과정내용폼 그리드 고정 열 인덱스 ──

    Private Function GetCurriWhitelist(grade As Integer) As HashSet(Of String)
        ' Grades 2 and below (including 0 or negatives) get the 13-code lower-grade set. Every
        ' other grade starts from the 15-code set below.
        If grade <= 2 Then Return New HashSet(Of String) From {"국", "수", "바", "슬", "즐", "통", "학", "종", "입", "자", "동", "진", "기"}
        Dim s As New HashSet(Of String) From {"국", "사", "도", "수", "과", "체", "음", "미", "영", "학", "종", "자", "동", "진", "기"}
        ' "실" is added only from grade 5 up. Grade 4 therefore gets 15 codes and grade 6 gets 16.
        If grade >= 5 Then s.Add("실")
        Return s
    End Function

#End Region


#Region " 읽기/구조 진단 — 화면·로직 없이 .ss7 구조만 덤프 "

    ''' <summary>
    ''' 화면·로직 없이 .ss7 구조만 덤프한다. 시트·열 헤더·앞쪽 데이터행의
    ''' 열 내용을 찍어 추출 로직(어느 열이 뭔지)을 진단·수정하는 데 쓴다.
    ''' 결과는 curridump.log (앱 폴더).
    ''' </summary>
    Public Function DumpSs7Structure(files As IEnumerable(Of String)) As String
        ' Only sheet 0 is examined, and at most the first 70 columns. Output goes to curridump.log
        ' in AppContext.BaseDirectory, which is replaced on each call.
        Dim sb As New StringBuilder()
        sb.AppendLine("=== .ss7 구조 실측 덤프 (curridump) " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
        For Each p As String In files
            sb.AppendLine(New String("═"c, 60))
            sb.AppendLine("FILE: " & p)
            ' A missing path is noted in the log and skipped, so the remaining files are still
            ' dumped.
            If Not File.Exists(p) Then sb.AppendLine("  (파일 없음)") : Continue For
            Dim sp As New FpSpread()
            sp.Visible = False : sp.Size = New Size(100, 100)
            Try
                sp.Open(p)
                sb.AppendLine("SheetCount=" & sp.Sheets.Count)
                Dim sv As SheetView = sp.Sheets(0)
                sb.AppendLine("Sheet0: Rows=" & sv.RowCount & " Cols=" & sv.ColumnCount)
                ' 헤더 행 전부 (앞쪽 70열까지)
                For r As Integer = 0 To sv.ColumnHeader.RowCount - 1
                    Dim hr As New StringBuilder("HDR r" & r & " :")
                    For c As Integer = 0 To Math.Min(sv.ColumnCount, 70) - 1
                        Dim t As String = sv.ColumnHeader.Cells(r, c).Text
                        If Not String.IsNullOrEmpty(t) Then hr.Append(" [" & c & "]=" & t.Replace(vbCrLf, "\n").Replace(vbLf, "\n"))
                    Next
                    sb.AppendLine(hr.ToString())
                Next
                ' 비어 있지 않은 데이터 행만 앞쪽 8건.
                Dim found As Integer = 0
                ' Rows with no text in the first 70 columns are skipped. The scan stops after 8
                ' rows that do have text, so very large sheets stay cheap to dump. Cell text
                ' longer than 25 characters is cut and ends with "…".
                For r As Integer = 0 To sv.RowCount - 1
                    Dim hasData As Boolean = False
                    Dim row As New StringBuilder("ROW " & r & " :")
                    For c As Integer = 0 To Math.Min(sv.ColumnCount, 70) - 1
                        Dim t As String = sv.Cells(r, c).Text
                        If Not String.IsNullOrEmpty(t) Then
                            Dim one As String = t.Replace(vbCrLf, "\n").Replace(vbLf, "\n")
                            If one.Length > 25 Then one = one.Substring(0, 25) & "…"
                            row.Append(" [" & c & "]=" & one)
                            hasData = True
                        End If
                    Next
                    If hasData Then sb.AppendLine(row.ToString()) : found += 1
                    If found >= 8 Then Exit For
                Next
            Catch exRead As Exception
                sb.AppendLine("  [오류] " & exRead.Message)
            Finally
                Try : sp.Dispose() : Catch : End Try
            End Try
        Next
        Dim logPath As String = Path.Combine(AppContext.BaseDirectory, "curridump.log")
        ' This write has no surrounding Try, so an IO error here propagates to the caller instead
        ' of producing the return string.
        File.WriteAllText(logPath, sb.ToString(), New UTF8Encoding(True))
        DumpSs7Structure = "curridump → " & logPath
    End Function

    ''' <summary>
    ''' 웹DB(TB_CURRI) → 그리드 적용 왕복 검증 (curriwebtest). 갈래 하나(국어 1학기 기본)를
    ''' 표준DB(TB_CURRI)에서 받아 그리드에 적용해 보고, 행수·첫행 ju 등을 같이 찍는다.
    ''' 웹 실패 시 로컬 마스터 자료가 있는지 확인한다. 결과는
    ''' curriwebtest.log(앱 폴더), 메서드는 한 줄 요약.
    ''' </summary>
    Public Function WebRoundTripTest(grade As Integer, year As String) As String
        ' The test always targets the first semester of subject "국", version "기본", for the given
        ' grade and year. Only the grade and year are chosen by the caller.
        Dim sb As New StringBuilder()
        Dim resultMsg As String = ""
        sb.AppendLine("=== curriwebtest (웹DB TB_CURRI → 그리드 왕복 검증) ===")
        sb.AppendLine("시각  : " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
        sb.AppendLine("대상  : " & grade & "학년 1학기 국어(국) 기본, 연도=" & year)
        sb.AppendLine("서버  : UseServerApi=" & DevExpress.WindowsMailClient.Win.Services.EduApiClient.UseServerApi())

        Try
            Dim res = DevExpress.WindowsMailClient.Win.Services.EduApiClient.CurriGet(grade, "1학기", "국", "기본", year)
            ' A null result, a null table or zero rows all count as a web failure. The local
            ' master is then checked instead of testing the grid.
            If res Is Nothing OrElse res.Item1 Is Nothing OrElse res.Item1.Rows.Count = 0 Then
                ' 웹 수신 실패 → 로컬 마스터로 폴백.
                sb.AppendLine("웹 수신: 실패(무응답/0행) → 웹 실패→로컬 폴백")
                Dim fb As String = ""
                Try
                    fb = LanleNixDb.Get교육과정원본(grade, "1학기", "국", "기본", year)
                Catch exFb As Exception
                    sb.AppendLine("로컬 폴백 조회 오류: " & exFb.Message)
                End Try
                ' The fallback counts as OK only when the local JSON is non-empty and at least 20
                ' characters long, the same threshold PushWebFiles uses before saving.
                If Not String.IsNullOrEmpty(fb) AndAlso fb.Length >= 20 Then
                    resultMsg = "웹 실패→로컬 폴백 OK (로컬 마스터 JSON " & fb.Length & "자)"
                Else
                    resultMsg = "웹 실패→로컬 폴백: 로컬 마스터에도 자료 없음"
                End If
                sb.AppendLine(resultMsg)
                ' The fallback branch writes its own log and returns early. If this write throws,
                ' the outer Catch replaces the message with an error and writes the log again.
                File.WriteAllText(Path.Combine(AppContext.BaseDirectory, "curriwebtest.log"), sb.ToString(), New UTF8Encoding(True))
                Return resultMsg
            End If

            Dim webRows As Integer = res.Item1.Rows.Count
            sb.AppendLine("웹 수신: " & webRows & "행, 업로드시각=" & res.Item2)
            ' Column "ju" of the first web row is printed so it can be compared by eye with the
            ' grid's first data row below.
            sb.AppendLine("웹 첫행 ju: " & res.Item1.Rows(0)("ju").ToString())

            ' 폼 선택 — FormTemplateFile(False)와 동일 규칙.
            Dim basePath As String = AppSettings.GetBasePath()

            ' 일반 과목 폼 템플릿.
            Dim templateSubtype As String = "교육과정내용폼"
            ' The template follows the rules of FormTemplateFile(False). The "12" form is used if
            ' its .ss7 exists, and for either form an .ss9 file is preferred over the .ss7.
            If File.Exists(Path.Combine(basePath, "프로그램자료", "교육과정내용폼12.ss7")) Then templateSubtype = "교육과정내용폼12"
            Dim tplSs9 As String = Path.Combine(basePath, "프로그램자료", templateSubtype & ".ss9")
            Dim tplSs7 As String = Path.Combine(basePath, "프로그램자료", templateSubtype & ".ss7")
            Dim tplFile As String = If(File.Exists(tplSs9), tplSs9, tplSs7)
            sb.AppendLine("템플릿: " & tplFile)

            ' 그리드 적용(ApplyRowsToGrid) → 적용 행수 확인.
            Dim sp As New FpSpread()
            sp.Visible = False : sp.Size = New Size(100, 100)
            Try
                sp.Open(tplFile)
                ' A template with no sheets throws. The outer Catch reports it, and the Finally
                ' still disposes the control.
                If sp.Sheets.Count = 0 Then Throw New InvalidOperationException("템플릿 시트 없음")
                Dim sv As SheetView = sp.Sheets(0)
                sb.AppendLine("그리드: Rows=" & sv.RowCount & " Cols=" & sv.ColumnCount)
                ' 헤더 구조 덤프
                For r As Integer = 0 To sv.ColumnHeader.RowCount - 1
                    Dim hr As New StringBuilder("HDR r" & r & " :")
                    For c As Integer = 0 To sv.ColumnCount - 1
                        Dim t As String = sv.ColumnHeader.Cells(r, c).Text
                        If Not String.IsNullOrEmpty(t) Then hr.Append(" [" & c & "]=" & t.Replace(vbCrLf, "\n").Replace(vbLf, "\n"))
                    Next
                    sb.AppendLine(hr.ToString())
                Next
                ' The web rows are applied through ApplyRowsToGrid. The fourth argument is Nothing
                ' here; its meaning lies inside ApplyRowsToGrid.
                ApplyRowsToGrid(sv, res.Item1, IsChangcheCode("국"), Nothing)

                ' 실제 자료행 카운트: Ju/De/So 중 하나라도 채워진 행.
                Dim cm As Dictionary(Of String, Integer) = CurriSubjectColMap
                Dim nonEmpty As Integer = 0
                ' The count starts at row 1, skipping row 0. A row counts when any of its ju, de
                ' or so cells is non-blank. For example, 40 web rows filling 40 grid rows reports
                ' a match.
                For r As Integer = 1 To sv.RowCount - 1
                    If CurriCell(sv, r, cm("ju")).Trim() <> "" OrElse CurriCell(sv, r, cm("de")).Trim() <> "" OrElse CurriCell(sv, r, cm("so")).Trim() <> "" Then nonEmpty += 1
                Next
                ' The first data row is read at index 1, the same row the count above starts from.
                Dim gridJu As String = CurriCell(sv, 1, cm("ju"))
                Dim gridDe As String = CurriCell(sv, 1, cm("de"))
                Dim gridCha As String = CurriCell(sv, 1, cm("cha"))
                ' The grid row count is compared with the web row count. The log line and the
                ' returned summary both say whether they match and include the first row's ju.
                sb.AppendLine("그리드 적용 행수: " & nonEmpty & " (웹 " & webRows & "행) → " & If(nonEmpty = webRows, "일치 ✓", "★불일치★"))
                sb.AppendLine("그리드 첫행: de=" & gridDe & " | cha=" & gridCha & " | ju=" & gridJu)
                resultMsg = "curriwebtest — 웹 " & webRows & "행 / 그리드 " & nonEmpty & "행 " & If(nonEmpty = webRows, "일치", "불일치") & " | 첫행 ju=" & gridJu
            Finally
                Try : sp.Dispose() : Catch : End Try
            End Try
        Catch exWt As Exception
            resultMsg = "curriwebtest 오류: " & exWt.Message
            sb.AppendLine("[오류] " & exWt.ToString())
        End Try
        sb.AppendLine(resultMsg)
        Try
            ' The final log write ignores IO errors, so the summary or error message is always
            ' returned.
            File.WriteAllText(Path.Combine(AppContext.BaseDirectory, "curriwebtest.log"), sb.ToString(), New UTF8Encoding(True))
        Catch
        End Try
        WebRoundTripTest = resultMsg
    End Function

#End Region


#Region " 부품 — 교육과정 관련 영역 동기화/폼 캐시 "

    ''' <summary>
    ''' 편집된 항목(id, 값1~값3)을 교과별로 묶어 교육과정2 JSON에 반영하고, 저장한 교과 수를 돌려준다.
    ''' </summary>
    Public Function SyncRelatedAreasToCurri2ByIds(연도 As String, edits As List(Of Tuple(Of Integer, String, String, String))) As Integer
        ' A null or empty edit list returns 0 without touching the database. Each edit is (id,
        ' value 1, value 2, value 3).
        If edits Is Nothing OrElse edits.Count = 0 Then Return 0

        Dim ids As New List(Of Integer)
        For Each e In edits : ids.Add(e.Item1) : Next
        ' All edited ids are resolved in one query. If none resolve, nothing is saved and 0 is
        ' returned.
        Dim dt As DataTable = LanleNixDb.Get교육과정InfoByIds(ids)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return 0

        ' id → row 빠른 조회용 매핑
        Dim idMap As New Dictionary(Of Integer, DataRow)()
        For Each dr As DataRow In dt.Rows
            ' If the query returns duplicate ids, the later row wins. Edits whose id is absent are
            ' skipped further down.
            idMap(Convert.ToInt32(dr("id"))) = dr
        Next

        ' 교과별로 묶어 한 번 읽고 한 번 저장한다.
        Dim partitions As New Dictionary(Of String, GroupPatch)()
        For Each e In edits
            Dim row As DataRow = Nothing
            If Not idMap.TryGetValue(e.Item1, row) Then Continue For

            Dim grade As Integer = Convert.ToInt32(row("학년"))
            Dim halfLabel As String = row("학기").ToString()
            Dim subjectCode As String = row("교과코드").ToString()
            Dim subjectName As String = row("교과명").ToString()
            Dim sortOrder As Integer = Convert.ToInt32(row("순번"))

            ' 학년, 학기, 교과코드 식별로 묶음
            Dim k As String = grade.ToString() & "|" & halfLabel & "|" & subjectCode
            Dim ptn As GroupPatch = Nothing
            If Not partitions.TryGetValue(k, ptn) Then
                ptn = New GroupPatch() With {
                    .학년 = grade, .학기 = halfLabel, .교과코드 = subjectCode, .교과명 = subjectName
                }
                partitions(k) = ptn
            End If

            ' 순번과 값1~값3을 교정 대상으로 추가 (Item1=순번, 나머지=값들)
            ptn.항목.Add(Tuple.Create(sortOrder, e.Item2, e.Item3, e.Item4))
        Next

        Dim results As Integer = 0
        For Each kvp As KeyValuePair(Of String, GroupPatch) In partitions
            Dim ptn As GroupPatch = kvp.Value
            Try
                ' 1. 교육과정2 JSON 획득
                Dim jsonStr As String = LanleNixDb.Get교육과정2(ptn.학년, ptn.학기, ptn.교과코드, 연도)
                ' A subject with no stored 교육과정2 JSON is skipped and not counted.
                If String.IsNullOrEmpty(jsonStr) Then Continue For

                ' "창체 분리" 여부에 따라 값1, 값2, 값3 열 위치 판단
                ' (colCount 60 이하면 창체 폼)
                Dim usesSplit As Boolean = False
                ' The stored JSON's colCount decides the layout. Any value of 60 or less selects
                ' the split form with value columns 10–12. Larger values, or no colCount at all,
                ' select columns 41–43.
                Dim colCountMatch As Match = Regex.Match(jsonStr, """colCount""\s*:\s*(\d+)")
                If colCountMatch.Success Then
                    usesSplit = (Integer.Parse(colCountMatch.Groups(1).Value) <= 60)
                End If

                Dim JuDeCha As Integer() = If(usesSplit,
                    New Integer() {10, 11, 12},
                    New Integer() {41, 42, 43})

                ' 2. 스프레드 템플릿 생성 (창체/정식 동적 판별)
                Dim tplPair = FormTemplateFile(usesSplit)
                Dim tplAbs As String = tplPair.Item1
                If Not File.Exists(tplAbs) Then Continue For

                Dim sp As New FpSpread()
                sp.Visible = False : sp.Size = New Size(100, 100)
                Try
                    sp.Open(tplAbs)
                    ' Continue For inside this Try still runs the Finally, so the control is
                    ' disposed on this early exit too.
                    If sp.Sheets.Count = 0 Then Continue For
                    Dim sv As SheetView = sp.Sheets(0)

                    ' 3. 이식한 로직(ApplyJsonToSheet)으로 시트 복구.
                    CurriculumGridJson.ApplyJsonToSheet(sv, jsonStr, 0, Nothing, False)

                    ' 4. 화면 순번 → 시트 행 매핑 (안내 행 제외, 자료가 있는 행만)
                    Dim cm As New Dictionary(Of Integer, Integer)()
                    ' Visible indexes start at 1 and go up by one only for rows that count. For
                    ' example, if row 0 is a notice row, row 1 is blank and row 2 has data,
                    ' sequence 1 maps to row 2.
                    Dim visIdx As Integer = 1 ' 순번

                    For rr As Integer = 0 To sv.RowCount - 1
                        If IsCurriNoticeRow(sv, rr) Then Continue For

                        Dim hasData As Boolean = False
                        ' 단원, 내용 중 하나라도 있으면 데이터 행
                        For Each col As Integer In New Integer() {1, 2, 3, 24, 27, 31}
                            If col < sv.ColumnCount AndAlso Not String.IsNullOrWhiteSpace(CurriCell(sv, rr, col)) Then
                                hasData = True : Exit For
                            End If
                        Next
                        If Not hasData Then Continue For

                        cm(visIdx) = rr
                        visIdx = visIdx + 1
                    Next

                    ' 5. 순번으로 행을 찾아 값1, 값2, 값3을 적용
                    Dim touched As Boolean = False
                    For Each ptnData In ptn.항목
                        ' ptnData = (Item1:순번, Item2:값1, Item3:값2, Item4:값3)
                        Dim r As Integer
                        ' Edits whose sequence number has no matching data row are skipped
                        ' silently. If two edits share one sequence number, the later one
                        ' overwrites the earlier.
                        If cm.TryGetValue(ptnData.Item1, r) Then
                            ' 가로로 이어진 세 칸(값1, 값2, 값3)에 적용
                            If JuDeCha(0) < sv.ColumnCount Then sv.Cells(r, JuDeCha(0)).Value = ptnData.Item2
                            If JuDeCha(1) < sv.ColumnCount Then sv.Cells(r, JuDeCha(1)).Value = ptnData.Item3
                            If JuDeCha(2) < sv.ColumnCount Then sv.Cells(r, JuDeCha(2)).Value = ptnData.Item4
                            touched = True
                        End If
                    Next

                    ' 6. 추출 및 저장
                    If touched Then
                        ' The patched sheet is serialized whole and replaces the stored 교육과정2 JSON
                        ' for that grade, semester, subject and year.
                        Dim outJson As String = CurriculumGridJson.SheetToJson(sv, 0, -1)
                        LanleNixDb.Save교육과정2(
                            ptn.학년, ptn.학기, ptn.교과코드, ptn.교과명, 연도, outJson)
                        results = results + 1
                    End If
                Finally
                    Try : sp.Dispose() : Catch : End Try
                End Try
            Catch ex As Exception
                ' 단일 교과의 부분적인 실패가 전체 동기화를 멈추게 하지 않음
                System.Diagnostics.Trace.TraceError("SyncRelatedAreasToCurri2ByIds [" & kvp.Key & "] " & ex.ToString())
            End Try
        Next

        Return results
    End Function

    ''' <summary>
    ''' Returns the template path plus the form's base name. The split form always uses 교육창체내용폼. The
    ''' regular form switches to the "12" variant when its .ss7 exists, and an .ss9 file is
    ''' preferred over .ss7 whenever it is present.
    ''' </summary>
    Private Function FormTemplateFile(isChangche As Boolean) As Tuple(Of String, String)
        Dim basePath As String = AppSettings.GetBasePath()
        Dim subName As String
        If isChangche Then
            subName = "교육창체내용폼"
        Else
            subName = "교육과정내용폼"
            If File.Exists(Path.Combine(basePath, "프로그램자료", "교육과정내용폼12.ss7")) Then subName = "교육과정내용폼12"
        End If
        Dim ss9 As String = Path.Combine(basePath, "프로그램자료", subName & ".ss9")
        Dim ss7 As String = Path.Combine(basePath, "프로그램자료", subName & ".ss7")
        Dim tplFile As String = If(File.Exists(ss9), ss9, ss7)
        Return Tuple.Create(tplFile, subName)
    End Function

    Private Function TemplateCache() As Dictionary(Of Boolean, FpSpread)
        ' Exposes the module's shared _tplCache dictionary, keyed by the same Boolean form choice
        ' that FormTemplateFile takes.
        Return _tplCache
    End Function


#End Region

End Module
End Namespace
