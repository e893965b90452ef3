' Saves, exports and checks the grid of specialist and extra-curricular teacher slots on this
' form. SaveTeachersCore validates each slot's first row and turns every slot into a dictionary of
' strings. It then tries the server API and falls back to direct MariaDB updates when the API is
' off or reports a negative result. ExportHwpAll reads the same columns into tuples for
' TukHwpExporter, and btnHwp_Click tries the original document first, falling back to an HTML
' preview whose HWP and DOCX callbacks call ExportHwpAll. VerifyHeadless reads the grid, re-saves,
' reloads through LoadTeachers, compares the two readings and writes a log.
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Modules.Tuk
Imports Connector3
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    Partial Public Class JeondamTeacherPoolForm
        Inherits EduXtraForm

        ' 전담/비교과 20슬롯 그리드 열 상수
        ' 전담 슬롯별 행 수

        ' ════════════════════════════════════════════════════════════
        '  저장 — API 우선, 실패 시 MariaDB 폴백
        ' ════════════════════════════════════════════════════════════
        ' 마지막 SaveTeachersCore 실행 때 구성한 슬롯 자료
        Private Function SaveTeachersCore() As String
            ' Returns a message for the user in every case; a validation failure returns before
            ' anything is sent to the server or database.
            Dim sheet = fpTeacher.ActiveSheet

            ' 보이는 슬롯의 첫 행에 81열 값을 비고(COL_DESC)로 옮겨 둔다.
            Try
                ' Only visible slots are touched, so a hidden slot keeps whatever COL_DESC already
                ' held; any error here is swallowed so the save still proceeds.
                For r = 1 To SLOT_COUNT
                    Dim rr = 슬롯첫행(r)
                    If Not sheet.Rows(rr).Visible Then Continue For
                    sheet.Cells(rr, COL_DESC).Value = If(sheet.Cells(rr, 81).Value, "")
                Next
            Catch
            End Try

            ' ── 저장 전 검증 — 빈 슬롯(몇교과 없음)은 검사 제외 ──
            For 슬 = 1 To SLOT_COUNT
                Dim r1 = 슬롯첫행(슬)
                Dim 전담명검증 = If(sheet.Cells(r1, 4).Value, "").ToString()   ' 몇교과
                If 전담명검증 = "" Then Continue For
                Dim 과목수 As Integer = 0
                ' The subject count is the first character of the 몇교과 text, so "3교과" requires
                ' columns 6, 7 and 8; a non-digit first character leaves 0 and skips the subject
                ' check.
                Integer.TryParse(전담명검증.Substring(0, 1), 과목수)
                ' "몇 교과" 수만큼 전담과목 선택 확인 (열 6~)
                For k = 0 To 과목수 - 1
                    Dim 과목 = If(sheet.Cells(r1, 6 + k).Value, "").ToString().Trim()
                    If 과목 = "" Then Return String.Format("{0}행: 과목수({1})만큼 과목을 선택하세요.", 슬, 전담명검증)
                Next
                ' 전담학년 1~6 (열 13~18) 최소 1개 체크
                Dim 학년선택 As Boolean = False
                ' Checks the grade columns from COL_GRADE1 through 18 and stops at the first
                ' checked cell.
                For c = COL_GRADE1 To 18
                    If IsChecked(sheet, r1, c) Then 학년선택 = True : Exit For
                Next
                If Not 학년선택 Then Return String.Format("{0}행: 전담학년을 1개 이상 체크하세요.", 슬)
            Next

            ' ── 검증 통과 → 슬롯 리스트 구성 ──
            Dim slots As New List(Of Dictionary(Of String, String))
            ' Unlike validation, this loop adds an entry for every slot, empty ones included, so
            ' blank slots are saved as blank values and overwrite their stored rows.
            For idx = 1 To SLOT_COUNT
                Dim r = 슬롯첫행(idx)
                Dim id As String = SlotName(idx - 1)
                Dim jname = JeondamGridStyle.이름만(If(sheet.Cells(r, 2).Value, "").ToString())     ' 전담명(합친 칸 앞쪽)
                Dim sCount = If(sheet.Cells(r, 4).Value, "").ToString()               ' 전담과목수(=몇교과)
                ' 과목열(6~10)에서 값이 있는 것만 수집
                Dim subject = ""
                For c = 6 To 10
                    Dim sv = If(sheet.Cells(r, c).Value, "").ToString().Trim()
                    If sv <> "" Then subject = subject & sv & ", "
                Next
                ' TrimEnd removes any trailing commas and spaces, turning "국어, 음악, " into "국어,
                ' 음악".
                subject = subject.TrimEnd(", ".ToCharArray())

                ' 전담학년: 13~18열 체크 → "3, 4, 5학년" / "3학년, 4학년, 5학년"
                Dim gCount As String = ""
                Dim grade As String = ""
                For c = COL_GRADE1 To 18
                    If IsChecked(sheet, r, c) Then
                        ' The grade number is the offset from COL_GRADE1 plus one; checks on the
                        ' 3rd, 4th and 5th grade columns give gCount "3, 4, 5학년" and grade "3학년,
                        ' 4학년, 5학년".
                        Dim g = c - COL_GRADE1 + 1
                        gCount = gCount & CStr(g) & ", "
                        grade = grade & CStr(g) & "학년, "
                    End If
                Next
                gCount = gCount.TrimEnd(", ".ToCharArray())
                If gCount <> "" Then gCount = gCount & "학년"
                grade = grade.TrimEnd(", ".ToCharArray())

                ' 시간수: 20열 계산값에서 숫자만
                Dim timeNum As String = CurHoursOf(sheet.Cells(r, COL_TIME).Value)

                Dim desc = If(sheet.Cells(r, COL_DESC).Value, "").ToString().Trim()
                Dim 담임들 As New List(Of String)
                ' Reads COL_ROOM from _슬롯줄수(idx) rows starting at the slot's first row; Math.Max
                ' keeps at least the first row when the count is 0. Values are joined with "|", so
                ' two rows "1-1" and "1-2" become "1-1|1-2".
                For k = 0 To Math.Max(0, _슬롯줄수(idx) - 1)
                    담임들.Add(If(sheet.Cells(r + k, COL_ROOM).Value, "").ToString().Trim())
                Next
                slots.Add(New Dictionary(Of String, String) From {
                    {"id", id},
                    {"jname", jname},
                    {"sCount", sCount},
                    {"subject", subject},
                    {"gCount", gCount},
                    {"grade", grade},
                    {"timeNum", timeNum},
                    {"desc", desc},
                    {"room", String.Join("|", 담임들)}
                })
            Next

            ' Stored before any save attempt, so _마지막slots holds the built data even when the save
            ' below fails.
            _마지막slots = slots

            ' ── 저장 전 서버 명단 스냅샷(id → 이름) — 저장 후 떠난 전담 정리에 사용 ──
            Dim 이전명단 As New Dictionary(Of String, String)
            Try
                ' Snapshot of stored id-to-name pairs taken before saving; rows missing an id or a
                ' name are skipped, and a failed load leaves the dictionary empty. It is handed to
                ' 떠난슬롯정리 only after a successful API save.
                Dim 직전 = DevExpress.WindowsMailClient.Win.Services.EduApiClient.TukTeacherLoad(sido, schoolFull, tyear)
                If 직전 IsNot Nothing Then
                    For Each row In 직전
                        Dim sid As String = If(row.ContainsKey("id"), If(row("id"), "").Trim(), "")
                        Dim snm As String = If(row.ContainsKey("name"), If(row("name"), "").Trim(), "")
                        If sid <> "" AndAlso snm <> "" Then 이전명단(sid) = snm
                    Next
                End If
            Catch
            End Try

            ' ── 1차: API 저장 ──
            If DevExpress.WindowsMailClient.Win.Services.EduApiClient.UseServerApi() Then
                Dim apiResult = DevExpress.WindowsMailClient.Win.Services.EduApiClient.TukTeacherSave(sido, schoolFull, tyear, MakerId(), slots)
                ' A non-negative result is reported as that many slots out of 20. Cleanup errors
                ' are ignored so that success is still reported, and a negative result falls
                ' through to the MariaDB path.
                If apiResult >= 0 Then
                    ' 떠난 전담 정리
                    Try : 떠난슬롯정리(slots, 이전명단) : Catch : End Try
                    Return String.Format("저장 완료 ({0}/{1}슬롯)", apiResult, 20)
                End If
                ' 음수 = 통신 실패 → 폴백으로 진행
            End If

            ' ── 2차: MariaDB 폴백 ──
            Dim MariaDB As New Connector3.MariaDB
            Try
                MariaDB.DBConnect = LegacyWebDb.ConnTuk
                ' Connect serves only as a reachability check and is closed right away; each later
                ' Execute is preceded by Close.
                If Not MariaDB.Connect() Then Return "특별실/전담 서버 연결 실패 — 저장하지 못했습니다."
                MariaDB.Close()

                ' If no 'T-교사' row exists for this sido, school and year, 20 empty rows named
                ' SlotName(0) to SlotName(19) are inserted with xNum set to their index, so the
                ' updates below have rows to match.
                Dim sqlr = String.Format("Select Count(xID) From TB_TEACHER Where xSido='{0}' And xSchool='{1}' And xYear='{2}' And xID='T-교사'", Esc(sido), Esc(schoolFull), Esc(tyear))
                If MariaDB.ExecuteCount(sqlr) = 0 Then
                    Dim wDate As String = Date.Now.ToString("yyyy.MM.dd")
                    For i = 0 To 19
                        MariaDB.Close()
                        MariaDB.Execute(String.Format("Insert into TB_TEACHER (xID, xNum, xSido, xSchool, xYear, xJname, xSCount, xSubject, xGCount, xGrade, xTimeNum, xDesc, xMakename, xMaketime) Values ('{0}','{1}','{2}','{3}','{4}','','','','','','','','{5}','{6}')",
                        SlotName(i), i, Esc(sido), Esc(schoolFull), Esc(tyear), Esc(MakerId()), wDate))
                    Next
                End If

                Dim cnt = 0
                ' One Update per slot, matched by id, year, sido and school. xNum becomes the list
                ' position, and xMakename is MakerId plus gTeacher, trimmed. cnt counts only the
                ' Execute calls that return True.
                For idx = 0 To slots.Count - 1
                    Dim item = slots(idx)
                    MariaDB.Close()
                    Dim ok = MariaDB.Execute(String.Format("Update TB_TEACHER Set xNum='{0}', xJName='{1}', xSCount='{2}', xSubject='{3}', xGCount='{4}', xGrade='{5}', xTimeNum='{6}', xDesc='{7}', xMakename='{12}', xMaketime='{13}' Where xID='{8}' And xYear='{9}' And xSido='{10}' And xSchool='{11}'",
                    idx, Esc(item("jname")), Esc(item("sCount")), Esc(item("subject")), Esc(item("gCount")), Esc(item("grade")), Esc(item("timeNum")), Esc(item("desc")), item("id"), Esc(tyear), Esc(sido), Esc(schoolFull), Esc((MakerId() + " " + AppSettings.gTeacher).Trim()), Esc(Date.Now.ToString("yyyy-MM-dd HH:mm"))))
                    If ok Then cnt += 1
                Next

                MariaDB.Close()
                MariaDB.Exit()
                Return String.Format("저장 완료 ({0}/{1}슬롯)", cnt, 20)

            Catch ex As Exception
                ' Close and Exit are each attempted separately so that a failure in one does not
                ' skip the other; the returned text carries the exception message.
                Try : MariaDB.Close() : Catch : End Try
                Try : MariaDB.Exit() : Catch : End Try
                Return "저장 오류: " & ex.Message
            End Try
        End Function

        ' 셀의 체크(TrueFalse) 상태
        Private Shared Function IsChecked(s As FarPoint.Win.Spread.SheetView, r As Integer, c As Integer) As Boolean
            ' An empty cell is unchecked; otherwise the text is parsed as a Boolean, so "True"
            ' gives True and any unparsable text such as "1" gives False.
            Dim v = s.Cells(r, c).Value
            If v Is Nothing Then Return False
            Dim b As Boolean = False
            Boolean.TryParse(v.ToString(), b)
            Return b
        End Function

        ''' <summary>
        ''' Maker identity written with saved rows, taken from AppSettings.외부아이디.
        ''' </summary>
        Private Function MakerId() As String
            Return AppSettings.외부아이디()
        End Function

        ' ════════════════════════════════════════════════════════════
        '  아래 한글 (출력 + 원본 문서 호출)
        ' ════════════════════════════════════════════════════════════
        Private Sub btnHwp_Click(sender As Object, e As EventArgs) Handles btnHwp.Click
            ' ① 원본 문서 먼저 띄우기 — 열리면 여기서 끝.
            '   실패하면 아래 서식 미리보기로 전환.
            Try
                ' The handler ends as soon as 문서로열기 returns; only an exception moves on to the
                ' preview.
                OutputHubForm.문서로열기(Me, "timedoc", "", 0, 0, "", "")
                Return
            Catch
            End Try

            ' ② 화면 속 서식 미리보기(편집 가능)
            Dim html As String = BuildPreviewHtml()
            ' An empty preview (no sheet, or a failed build) goes straight to HWP export instead.
            If html <> "" Then
                Dim prev As New DevExpress.WindowsMailClient.Win.Forms.OutputPreviewForm()
                prev.Setup(tyear & "학년도 전담교사 배당", html, "")
                prev.DocKind = "jeondamalloc"        ' ③ 데이터로 새 서식 만드는 단축키 노출
                prev.DocGrade = 0     ' 학교 전체
                prev.DocBan = 0
                ' MakeHwp ignores its tag and returns "열었습니다" whatever ExportHwpAll produced;
                ' MakeDocx runs the export in test mode and passes its returned string to
                ' HwpToDocx.Convert.
                prev.MakeHwp = Function(tag As String)
                                   ExportHwpAll(False)
                                   Return "열었습니다"
                               End Function
                prev.MakeDocx = Function(tag As String)
                                    Return HwpToDocx.Convert(ExportHwpAll(True))
                                End Function
                prev.Show(Me)
            Else
                ExportHwpAll(False)
            End If
        End Sub

        Private Function BuildPreviewHtml() As String
            Try
                ' Without a sheet there is nothing to render, and the empty result makes the
                ' caller export directly.
                If fpTeacher Is Nothing OrElse fpTeacher.Sheets.Count = 0 Then
                    Return ""
                End If

                Dim tempPath As String = System.IO.Path.Combine(
            AppSettings.GetBasePath(),
            "프로그램자료", "Temp", "전담교사배당미리보기.html")

                ' Renders the active sheet with the year title and school name (blank when gSchool
                ' is Nothing), using a temp file under the base path; any exception yields "" so
                ' the caller falls back.
                Dim html = DevExpress.WindowsMailClient.Win.Modules.Output.SpreadHtmlBuilder.Build(
            fpTeacher.ActiveSheet,
            tyear & "학년도 전담교사 배당",
            If(AppSettings.gSchool, ""),
            tempPath, "", "", False)

                Return html
            Catch
                Return ""
            End Try
        End Function

        ' 검증용 미리보기 HTML
        Friend Function BuildPreviewForVerify() As String
            ' Exposes the same preview build to other code in the assembly for checking.
            Return BuildPreviewHtml()
        End Function


        ' ════════════════════════════════════════════════════════════════
        '  아래 한글 출력 — TukHwpExporter로 양식 파일 복사 + 데이터 채우기
        ' ════════════════════════════════════════════════════════════════
        Public Function ExportHwpAll(autoTest As Boolean) As String
            Dim sheet = fpTeacher.ActiveSheet

            ' 각 tuple = (슬롯 id, 전담명, 과목 "국어, 음악", 학년 "3, 4학년", 시간수)
            Dim slots As New List(Of Tuple(Of String, String, String, String, String))

            ' Unlike saving, slots without a name are skipped, so only named slots reach the
            ' exporter and their order follows the slot numbers.
            For idx = 1 To SLOT_COUNT
                Dim r = 슬롯첫행(idx)
                Dim jname = JeondamGridStyle.이름만(If(sheet.Cells(r, 2).Value, "").ToString())   ' 전담명(합친 칸 앞쪽)
                If jname = "" Then Continue For

                ' 과목 — 값이 있는 과목열만
                Dim subject = ""
                For c = 6 To 10
                    Dim sv = If(sheet.Cells(r, c).Value, "").ToString().Trim()
                    If sv <> "" Then subject = subject & sv & ", "
                Next
                subject = subject.TrimEnd(", ".ToCharArray())

                ' 전담학년 (13~18열 → "3, 4, 5학년")
                Dim grade As String = ""
                For c = COL_GRADE1 To 18
                    ' Grades are joined as numbers with one suffix, e.g. "3, 4, 5학년".
                    If IsChecked(sheet, r, c) Then grade = grade & CStr(c - COL_GRADE1 + 1) & ", "
                Next
                grade = grade.TrimEnd(", ".ToCharArray())
                If grade <> "" Then grade = grade & "학년"

                slots.Add(Tuple.Create(SlotName(idx - 1), jname, subject, grade, CurHoursOf(sheet.Cells(r, COL_TIME).Value)))
            Next

            ' With no named slots nothing is exported; the message is suppressed in test mode and
            ' "" is returned either way.
            If slots.Count = 0 Then
                If Not autoTest Then
                    DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(
                        "전담교사가 없습니다. 명부와 과목을 먼저 등록하세요.", "전담/비교과 시간배당", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
                Return ""
            End If

            ' 학기
            Dim semester As String = JeondamPlanStore.학기

            ' The exporter receives the base path, year and school name, and the semester comes
            ' from JeondamPlanStore.학기; its return value is passed straight back to the caller.
            Dim exporter As New TukHwpExporter(
                AppSettings.GetBasePath(),
                tyear,
                schoolFull)
            exporter.AutoTestMode = autoTest

            Return exporter.ExportJeondamAll(slots, semester)
        End Function

        ' ── 검증: 조회 → 재저장 → 재조회 → 대조, 결과를 로그 파일로 남긴다 ──
        Public Sub VerifyHeadless()
            ' The same BuildRows extraction over fpTeacher.ActiveSheet is invoked before and after
            ' the reload, so both readings are produced the same way.
            Dim builder As New SummaryBuilder(Nothing)
            builder.Host = Me
            Dim log As New System.Text.StringBuilder()
            log.AppendLine("=== 전담교사 등록 검증 " & System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
            log.AppendLine("신분: " & sido & " / " & schoolFull & " / " & tyear)
            ' 판정용 그리드 스냅샷
            builder.Sheet = fpTeacher.ActiveSheet
            Dim 조회 As New ResultFactory(Of List(Of String))(AddressOf builder.BuildRows)

            ' ① 화면 조회
            Dim 첫행 = 조회.Invoke()
            log.AppendLine("① 조회: " & 첫행.Count & "건 — " & lblStatus.Text)
            For Each L In 첫행
                log.AppendLine("   " & L)
            Next

            ' ② 화면에 조회된 그대로 재저장 (자료 있을 때만)
            Dim msg = If(첫행.Count > 0, SaveTeachersCore(), "(입력 없음 — 저장 생략)")
            log.AppendLine("② 재저장: " & msg)

            ' ③ 재조회 → 대조
            LoadTeachers()
            Dim 대조 = 조회.Invoke()
            ' The readings match only when both counts are equal and every line matches in order.
            Dim 일치 As Boolean = (첫행.Count = 대조.Count)
            If 일치 Then
                For i = 0 To 첫행.Count - 1
                    If 첫행(i) <> 대조(i) Then 일치 = False : Exit For
                Next
            End If
            log.AppendLine("③ 재조회: " & 대조.Count & "건 → 대조 " & If(일치, "일치 ✓", "불일치 ✗"))
            If Not 일치 Then
                For Each L In 대조
                    log.AppendLine("   " & L)
                Next
            End If

            ' PASS needs a match with at least one row; no rows gives SKIP, and anything else is
            ' FAIL. The log overwrites teacherpool_verify.log in the startup folder, and write
            ' errors are ignored.
            log.AppendLine("결과: " & If(일치 AndAlso 첫행.Count > 0, "PASS", If(첫행.Count = 0, "SKIP(자료 없음)", "FAIL")))
            Try
                System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "teacherpool_verify.log"), log.ToString(), System.Text.Encoding.UTF8)
            Catch
            End Try
        End Sub

        Private Function Esc(t As String) As String
            If t Is Nothing Then Return ""
            ' Nothing becomes ""; backslashes and single quotes are doubled, so O'Neil becomes
            ' O''Neil and a\b becomes a\\b.
            Return t.Replace("\", "\\").Replace("'", "''")
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' Disposes the designer components only on an explicit dispose, then lets the base
            ' form release its own resources.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class
End Namespace
