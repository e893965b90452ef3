' Self-check and audit helpers for the curriculum edit form, plus styling and row-offset helpers
' for its Spread sheet. RunEtcTabCheck works only on the isolated test database. It opens real
' form instances, rewrites quoted "자" cells in the stored timetable JSON to "독", then checks tab
' visibility, match codes, schedule dates, unified mode, the activity summary and a
' save-and-reload round trip. It returns a text report of pass/fail results. RunSubjectAudit opens
' a hidden form for each semester and has AuditInto write its visible tabs, lesson counts and
' textbook cache. Each form these routines close has suppressSaveOnClose set first.
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraLayout
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Imports System.IO
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    ' ────────────────────────────────────────
    ' 핵심 (Module level)
    ' ────────────────────────────────────────

    ' 현재 열린 과목 (SQL JOIN 방식)

    ' ★ 저장 필요 플래그 — 사용자가 편집했을 때만 True

    ' ★ 로딩 중 플래그 — LoadSubjectData 실행 중에는 SelectionChanged 무시
    '   진입점 A1+A3: 콤보 조작 + 키보드 방향키로 Spread 포커스 시
    '   SelectionChanged 가 발화돼 OnSave → LoadSubjectData 재귀 폭발 차단

    ' ────────────────────────────────────────
    ' 시트 배경색
    ' ────────────────────────────────────────

    ' ────────────────────────────────────────
    ' 과목 코드 목록
    ' ────────────────────────────────────────

    ' ────────────────────────────────────────
    ' 창체 양식 과목
    ' ────────────────────────────────────────

    ' ────────────────────────────────────────
    ' 검인정 캐시
    ' ────────────────────────────────────────

    Public Shared Function RunEtcTabCheck(grade As Integer) As String
        Dim sb As New System.Text.StringBuilder()
        sb.AppendLine("=== etctab " & System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
        sb.AppendLine("    DB=" & EasyEduDb.DbPath)
        Dim piPass As Integer = 0, piFail As Integer = 0
        ' Object.Equals needs matching types as well as values, so an Integer 0 matches 0 but the
        ' string "0" would not. Passes only increment piPass; failures are also written with both
        ' values, and String.Concat turns Nothing into an empty string.
        Dim chk = Sub(name As String, got As Object, exp As Object)
                      If Object.Equals(got, exp) Then piPass += 1 : Return
                      piFail += 1
                      sb.AppendLine("  실패 " & name & ": 받은값[" & String.Concat(got) & "] 기대값[" & String.Concat(exp) & "]")
                  End Sub

        ' The global grade is changed before any form is built, and ban and year come from the
        ' current settings, so every database call below works on this grade, ban and yr.
        AppSettings.gHaknyun = grade
        Dim ban As Integer = AppSettings.gBan
        Dim yr As String = AppSettings.gYear

        ' ★ 격리 DB에서만 한다 (AppName="EasyEduTest" 이어야 EasyEduDb.TestRunMode 가 섬).
        '   이 확인이 먼저 — 틀리면 아무것도 건드리지 않는다.
        If Not EasyEduDb.TestRunMode Then
            ' This check runs before any write, so outside test mode the report holds only the
            ' header, the DB line and this line.
            sb.AppendLine("중단 — EASYEDU_TESTRUN=1 이 아니다(실 DB에 글자를 심을 수 없다).")
            Return sb.ToString()
        End If

        Try
            ' ① 폼을 띄운다 — 이 학년 그대로 연다.
            Dim cap As New EduCurriculumEditForm()
            cap.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            cap.Location = New System.Drawing.Point(0, 0)
            cap.Show()
            ' Twelve rounds of DoEvents with 60 ms sleeps (about 720 ms) let the form finish
            ' loading and painting before the screen is copied.
            For iw As Integer = 1 To 12 : System.Windows.Forms.Application.DoEvents() : System.Threading.Thread.Sleep(60) : Next
            EtcCapture(cap, "etctab_before.png")

            ' ① 기타로 쓰이는 탭이 몇 개 켜져 있는지 센다.
            '    화면에 실제로 보이는 탭만 센다.
            Dim visibleEtc As New List(Of String)
            ' A code counts only if it has a tab button and that button is Visible. Before
            ' planting, no "other" tab is expected to show, so the expected count is 0.
            For Each ec In ChangcheRule.기타과목코드들
                If cap.allTabButtons.ContainsKey(ec) AndAlso cap.allTabButtons(ec).Visible Then
                    visibleEtc.Add(ec)
                End If
            Next
            sb.AppendLine("── ① 심기 전 ──")
            chk("기타 탭 개수", visibleEtc.Count, 0)

            ' The flag is set before Close so that closing this probe form does not trigger a
            ' save.
            cap.suppressSaveOnClose = True
            cap.Close()
            cap.Dispose()
        Catch ex As System.Exception
            piFail += 1 : sb.AppendLine("  실패 ① 예외: " & ex.Message)
        End Try

        ' ② "자"를 "독"으로 바꿔 심는다 (DB에 직접).
        '    ★ DB 글자만 바꾼다. 탭 버튼 Text 는 건드리지 않는다.
        Dim replaced As Integer = 0
        Try
            For Each hk In {"연간", "1학기", "2학기"}
                Dim jj = EasyEduDb.Get연간시간표2(grade, ban, hk, yr)
                ' Stored text shorter than 10 characters is treated as empty, and that period key
                ' is skipped.
                If jj Is Nothing OrElse jj.Length < 10 Then Continue For
                Dim cnt As Integer = 0
                Dim builder As New System.Text.StringBuilder()
                Dim from As Integer = 0
                ' At most 6 quoted "자" tokens are replaced per key, and from = hit + 3 skips the
                ' three-character token. Example: ["자","자"] gives hit 1, so "[" plus "독" is
                ' written and from becomes 4. Then hit 5 gives "," plus "독" and from becomes 8.
                ' The tail "]" makes ["독","독"] with cnt 2.
                While cnt < 6
                    Dim hit As Integer = jj.IndexOf("""자""", from)
                    If hit < 0 Then Exit While
                    builder.Append(jj, from, hit - from)
                    builder.Append("""독""")
                    from = hit + 3
                    cnt += 1
                End While
                ' A key with no hit is not saved again, so its stored text stays byte-for-byte as
                ' it was.
                If cnt = 0 Then Continue For
                builder.Append(jj, from, jj.Length - from)
                EasyEduDb.Save연간시간표2(grade, ban, hk, yr, "", builder.ToString())
                ' The total over all three keys becomes the expected count for the summary,
                ' schedule and tab checks below.
                replaced += cnt
            Next
        Catch ex As System.Exception
            piFail += 1 : sb.AppendLine("  심기 예외: " & ex.Message)
        End Try
        sb.AppendLine("── 심기: ""자"" → ""독"" " & replaced & "칸 (격리 DB에만) ──")

        ' 심은 칸이 창체 총합과 기타 영역으로 세어지는가.
        Try
            ' Only the yearly grid is read back. Each week is scanned as 6 days by 10 periods.
            Dim ws2 = YearTime.YearGridDbReader.ReadWeeks(grade, ban, "연간", yr, "")
            Dim allChg As Integer = 0, etcChg As Integer = 0
            If ws2 IsNot Nothing Then
                For Each wg In ws2
                    For d As Integer = 0 To 5
                        For p As Integer = 0 To 9
                            Dim tag = If(wg.Tags(d, p), "")
                            ' Holiday, vacation and event-day slots are never counted. Cells that
                            ' are empty or longer than 4 characters are not treated as activity
                            ' codes either.
                            If tag = "holiday" OrElse tag = "vacation" OrElse tag = "eventday" Then Continue For
                            Dim hh = If(wg.Cells(d, p), "").Trim()
                            If hh = "" OrElse hh.Length > 4 Then Continue For
                            If ChangcheRule.총합포함(hh) Then allChg += 1
                            If ChangcheRule.영역판정(hh) = 창체영역.기타 Then etcChg += 1
                        Next
                    Next
                Next
            End If
            sb.AppendLine("   심은 뒤 창체 총합 " & allChg & " (그 중 기타 " & etcChg & ")")
            chk("심은 독 칸이 창체로 세어진다", etcChg, replaced)
        Catch ex As System.Exception
            piFail += 1 : sb.AppendLine("  실패 총합 예외: " & ex.Message)
        End Try

        ' ②③④ 폼을 다시 띄운다 — 심어진 줄로.
        Dim cap2 As EduCurriculumEditForm = Nothing
        Try
            cap2 = New EduCurriculumEditForm()
            cap2.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            cap2.Location = New System.Drawing.Point(0, 0)
            cap2.Show()
            For iw As Integer = 1 To 12 : System.Windows.Forms.Application.DoEvents() : System.Threading.Thread.Sleep(60) : Next
            EtcCapture(cap2, "etctab_after.png")

            ' ② 심은 뒤 — 보이는 기타 탭은 [독].
            sb.AppendLine("── ② 심은 뒤 탭 ──")
            Dim visibleAfter As New List(Of String)
            For Each ec In ChangcheRule.기타과목코드들
                If cap2.allTabButtons.ContainsKey(ec) AndAlso cap2.allTabButtons(ec).Visible Then
                    visibleAfter.Add(ec)
                End If
            Next
            ' After planting, "독" should be the only visible "other" tab. Its button text with
            ' spaces removed should read "독서".
            chk("보이는 기타 탭", String.Join(",", visibleAfter), "독")
            chk("[독] 탭 글자", If(cap2.allTabButtons.ContainsKey("독"), cap2.allTabButtons("독").Text.Replace(" ", ""), ""), "독서")

            ' ③ 보이는 탭을 고른다 = currentSubject 를 [독]으로 바꾼다.
            cap2.currentSubject = "독"
            cap2.currentSubjectName = "독서"

            ' 매칭 코드에 "창"이 끼지 않아야 한다.
            Dim dokCodes = cap2.BuildScheduleMatchCodes()
            ' The match codes must be exactly "독". If "창" were among them, this tab would also
            ' claim the combined activity cells.
            chk("독 탭 매칭 코드(""창"" 안 훔친다)", String.Join(",", dokCodes), "독")
            Dim schedList = cap2.GetSubjectScheduleFromDb()
            sb.AppendLine("   독 탭 적용날짜 " & schedList.Count & "칸: " &
                String.Join(" · ", schedList.Take(8).Select(Function(ep) ep.DateStr & "-" & ep.Period)))
            ' Each planted cell should yield exactly one schedule entry from the database.
            chk("적용날짜 칸 수 = 심은 칸 수", schedList.Count, replaced)

            ' ②-2 통합 모드 — 자·동·진 탭은 숨고 [독]·[창 체] 탭은 보인다.
            Dim etcAllBefore As Boolean = AppSettings.gChangcheSplit
            Dim cap3 As EduCurriculumEditForm = Nothing
            Try
                AppSettings.gChangcheSplit = False
                cap3 = New EduCurriculumEditForm()
                cap3.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                cap3.Location = New System.Drawing.Point(0, 0)
                cap3.Show()
                ' This form gets only eight DoEvents rounds and no sleeps, since nothing is
                ' captured from it.
                For iw As Integer = 0 To 7 : System.Windows.Forms.Application.DoEvents() : Next

                Dim visibleEtcAfter As New List(Of String)
                For Each ec In ChangcheRule.기타과목코드들
                    If cap3.allTabButtons.ContainsKey(ec) AndAlso cap3.allTabButtons(ec).Visible Then
                        visibleEtcAfter.Add(ec)
                    End If
                Next
                chk("통합 모드에서도 [독] 탭", String.Join(",", visibleEtcAfter), "독")
                ' allTabButtons is indexed directly here, so a missing "자", "동" or "진" button
                ' throws. The catch below then records it as a failure.
                chk("통합 모드에선 자·동·진 탭 숨김",
                    cap3.allTabButtons("자").Visible OrElse cap3.allTabButtons("동").Visible OrElse cap3.allTabButtons("진").Visible, False)
                chk("통합 모드엔 [창 체] 탭", cap3.allTabButtons("창").Visible, True)

                cap3.suppressSaveOnClose = True
                cap3.Close()
                cap3.Dispose()
            Catch ex2 As System.Exception
                piFail += 1 : sb.AppendLine("  실패 ②-2 예외: " & ex2.Message)
            Finally
                Try
                    ' This runs only when an exception skipped the normal close. The disposed
                    ' check keeps a form from being closed twice.
                    If cap3 IsNot Nothing AndAlso Not cap3.IsDisposed Then
                        cap3.suppressSaveOnClose = True
                        cap3.Close()
                        cap3.Dispose()
                    End If
                Catch : End Try
                ' 되돌림
                AppSettings.gChangcheSplit = etcAllBefore
            End Try

            ' ③-2 창체 종합
            sb.AppendLine("── ③-2 창체 종합 ──")
            ' Switching to "종" and loading the summary fills _jongSlots. Item4 of each slot holds
            ' the subject code, and the number of "독" rows must equal the planted count.
            cap2.currentSubject = "종"
            cap2.LoadChangcheSummary()
            For iw As Integer = 0 To 4 : System.Windows.Forms.Application.DoEvents() : Next
            Dim dokJong As Integer = 0, allJong As Integer = 0
            If cap2._jongSlots IsNot Nothing Then
                allJong = cap2._jongSlots.Count
                For Each js In cap2._jongSlots
                    If js.Item4 = "독" Then dokJong += 1
                Next
            End If
            sb.AppendLine("   종합 줄 " & allJong & " (그 중 독 " & dokJong & ")")
            ' 코드가 "독"이어야 종합에도 든다.
            chk("창체 종합에 독 줄이 그대로 든다", dokJong, replaced)
            EtcCapture(cap2, "etctab_jong.png")

            ' ④ 저장 왕복 — 영역이 제자리로 가나.
            '    ★ 저장이 데이터베이스에 진짜 글자를 심는다 — 격리 DB에만.
            cap2.currentSubject = "독"
            cap2.currentSubjectName = "독서"
            ' isLoading is raised around each load so that selection events fired while the sheet
            ' refills are ignored and do not start a save.
            cap2.isLoading = True
            cap2.LoadSubjectData("독")
            cap2.isLoading = False
            For iw As Integer = 0 To 2 : System.Windows.Forms.Application.DoEvents() : Next

            Dim sh = cap2.fpSpread.ActiveSheet
            ' The HHmmss suffix makes the topic differ on each run, so a value left by an earlier
            ' run cannot pass the check.
            Dim kExp = "독서 왕복시험 " & System.DateTime.Now.ToString("HHmmss")
            ' Row 1 is written because row 0 is the helper row on activity-form sheets. Column 3
            ' holds the topic and column 5 the area.
            sh.Cells(1, 3).Value = kExp
            sh.Cells(1, 5).Value = "동아리활동"
            ' The flag is set by hand because these cell writes do not go through user editing,
            ' and the save only runs when the flag is set.
            cap2.isDirty = True
            cap2.OnSave(Nothing, Nothing)
            For iw As Integer = 0 To 2 : System.Windows.Forms.Application.DoEvents() : Next
            cap2.isLoading = True
            ' Reloading from the database means the values checked next come from storage, not
            ' from the cells just written.
            cap2.LoadSubjectData("독")
            cap2.isLoading = False
            For iw As Integer = 0 To 2 : System.Windows.Forms.Application.DoEvents() : Next
            sh = cap2.fpSpread.ActiveSheet

            sb.AppendLine("── ④ 저장 왕복 ──")
            chk("학습주제", cap2.SafeGet(sh, 1, 3).Trim(), kExp)
            chk("영역", cap2.SafeGet(sh, 1, 5).Trim(), "동아리활동")
            ' Normalising the area name must leave "동아리활동" unchanged, so the saved area reads back
            ' under its current name.
            Dim dok2 As String = ChangcheRule.영역이름정규화(cap2.SafeGet(sh, 1, 5).Trim())
            chk("영역이 지금 이름으로 읽힌다", dok2, "동아리활동")
            For iw As Integer = 0 To 7 : System.Windows.Forms.Application.DoEvents() : System.Threading.Thread.Sleep(60) : Next
            EtcCapture(cap2, "etctab_dok.png")
        Catch ex As System.Exception
            ' This block reports the full exception text, including the stack trace, unlike the
            ' other blocks, which report only the message.
            piFail += 1 : sb.AppendLine("  실패 ②③④ 예외: " & ex.ToString())
        Finally
            Try
                If cap2 IsNot Nothing Then
                    cap2.suppressSaveOnClose = True
                    cap2.Close()
                    cap2.Dispose()
                End If
            Catch : End Try
        End Try

        ' The failure count also includes exceptions caught above, so the total is the number of
        ' checks plus the number of blocks that threw.
        sb.AppendLine(If(piFail = 0, "=== 성공 — " & piPass & "건 모두 통과 ===", "=== 실패 — " & (piPass + piFail) & "건 중 " & piFail & "건 어긋남 ==="))
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Copies the form's on-screen rectangle into a PNG in the startup folder. CopyFromScreen grabs
    ''' whatever is visible there, so the form is brought to front first; callers place it at (0,0).
    ''' A zero-size form is skipped, and any failure is silently ignored.
    ''' </summary>
    Friend Shared Sub EtcCapture(frm As System.Windows.Forms.Form, fileName As String)
        Try
            frm.BringToFront()
            System.Windows.Forms.Application.DoEvents()
            Dim r = frm.Bounds
            If r.Width <= 0 OrElse r.Height <= 0 Then Return
            Using bmp As New System.Drawing.Bitmap(r.Width, r.Height)
                Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
                    g.CopyFromScreen(r.Location, System.Drawing.Point.Empty, r.Size)
                End Using
                bmp.Save(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, fileName), System.Drawing.Imaging.ImageFormat.Png)
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' For each semester, sets the global semester, opens a form far off screen at (-6000,-6000)
    ''' and appends its audit. Only 1학기 and 2학기 are audited. A form that fails to open adds one
    ''' error line, and the loop goes on with the next semester.
    ''' </summary>
    Public Shared Function RunSubjectAudit(grade As Integer) As String
        Dim sb As New System.Text.StringBuilder()

        AppSettings.gHaknyun = grade
        For Each hk In {"1학기", "2학기"}
            AppSettings.gHakki = hk
            Dim frm As EduCurriculumEditForm = Nothing
            Try
                frm = New EduCurriculumEditForm()
                frm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                frm.Location = New System.Drawing.Point(-6000, -6000)
                frm.Show()
                For i As Integer = 0 To 4 : System.Windows.Forms.Application.DoEvents() : Next  ' Load + JSON 로드 + 탭 표시 완료 대기
                frm.AuditInto(sb)
            Catch ex As System.Exception
                sb.AppendLine("── " & grade & "학년 " & hk & " ── 폼 생성 실패: " & ex.Message)
            Finally
                Try
                    If frm IsNot Nothing Then frm.suppressSaveOnClose = True : frm.Close() : frm.Dispose()
                Catch
                End Try
            End Try
        Next
        Return sb.ToString()
    End Function

    Friend Sub AuditInto(sb As System.Text.StringBuilder)
        ' Grades 1–2 use codes12, grades 3–4 use codes34, and any higher grade uses codes56. Any
        ' semester value containing "1" is labelled 1학기, and every other value 2학기.
        Dim codes As String() = If(thak <= 2, codes12, If(thak <= 4, codes34, codes56))
        Dim hk = If(hakki.Contains("1"), "1학기", "2학기")
        sb.AppendLine("──────── " & thak & "학년 " & hk & " (" & tyear & "년) ────────")
        sb.AppendLine("  통합모드: " & If(AppSettings.gBaSeulJeulSplit, "바·슬·즐 분리", "통합(통)"))

        ' 보이는 탭
        Dim visible As New List(Of String)
        Dim hidden As New List(Of String)
        ' Each code falls into exactly one group: visible, hidden, or hidden with "(단추없음)" when no
        ' button exists.
        For Each c In codes
            If Not allTabButtons.ContainsKey(c) Then
                hidden.Add(c & "(단추없음)")
            ElseIf allTabButtons(c).Visible Then
                visible.Add(c)
            Else
                hidden.Add(c)
            End If
        Next
        sb.AppendLine("  보이는 탭 " & visible.Count & "개: " & String.Join(" ", visible.Select(Function(c) c & "=" & CurriculumSampleMigrator.GetSubjectFullName(c))))
        sb.AppendLine("  숨은 탭 " & hidden.Count & "개: " & String.Join(" ", hidden))

        ' 과목별 DB 차시수 (탭 상태와 교차 — 숨겨졌는데 자료가 있으면 ⚠)
        Dim noData As New List(Of String)
        For Each subj In codes
            ' "종" and "학" are skipped because no lesson data is counted for them.
            If subj = "종" OrElse subj = "학" Then Continue For
            Dim nCha As Integer = 0
            Try
                Dim j = EasyEduDb.Get교육과정2(thak, hk, subj, tyear)
                If j IsNot Nothing AndAlso j.Length > 10 Then
                    Dim p = 0
                    Do
                        ' Lessons are counted by ordinal matches of "seq":, and p += 6 moves past
                        ' the six-character key. Example: [{"seq":1},{"seq":2}] gives 2. Stored
                        ' text of 10 characters or fewer counts as 0.
                        p = j.IndexOf("""seq"":", p, StringComparison.Ordinal)
                        If p < 0 Then Exit Do
                        nCha += 1 : p += 6
                    Loop
                End If
            Catch ex As System.Exception
                sb.AppendLine("    [" & subj & "] 읽기 오류: " & ex.Message)
            End Try
            ' Every subject line shows its tab state beside its count, so a hidden tab that still
            ' has data, or a visible one without data, shows up.
            Dim tabState = If(allTabButtons.ContainsKey(subj) AndAlso allTabButtons(subj).Visible, "보임", "숨김")
            If nCha = 0 Then
                noData.Add(subj & "(" & tabState & ")")
            Else
                sb.AppendLine("    " & subj & " " & CurriculumSampleMigrator.GetSubjectFullName(subj) & " : " & nCha & "차시 [" & tabState & "]")
            End If
        Next
        If noData.Count > 0 Then sb.AppendLine("    ⚠자료 없음: " & String.Join(" ", noData))

        ' 검인정 정보 (3학년 이상 — 1·2학년은 모두 국정이라 출판사 없음)
        If thak < 3 Then
            sb.AppendLine("  검인정: 1·2학년은 국정 교과서 — 해당 없음")
        Else
            sb.AppendLine("  검인정 캐시 출처: " & cacheSource)
            For Each subj In textbookSubjects
                ' "실" is reported only from grade 5 upward.
                If subj = "실" AndAlso thak < 5 Then Continue For
                Dim n출 As String = "0", n선 As String = "(선택없음)", n샘 As String = "0"
                Try
                    ' Any cache dictionary may be Nothing or lack the code. The defaults "0" and
                    ' "(선택없음)" then stay, and lookup errors are ignored.
                    If cachedMasterByCode IsNot Nothing AndAlso cachedMasterByCode.ContainsKey(subj) Then n출 = cachedMasterByCode(subj).Count.ToString()
                    If cachedSchoolByCode IsNot Nothing AndAlso cachedSchoolByCode.ContainsKey(subj) Then n선 = cachedSchoolByCode(subj)
                    If cachedAvailByCode IsNot Nothing AndAlso cachedAvailByCode.ContainsKey(subj) Then n샘 = cachedAvailByCode(subj).Count.ToString()
                Catch
                End Try
                sb.AppendLine("    " & subj & " " & CurriculumSampleMigrator.GetSubjectFullName(subj) & " : 출판사 " & n출 & "곳 / 우리학교 선택=" & n선 & " / 샘플보유 " & n샘 & "곳")
            Next
        End If
        sb.AppendLine()
    End Sub

    ' ────────────────────────────────────────
    ' 검인정 DB의 출판사를 시트에 기록
    ' 1. Row 0, 47열: 화면 표시
    ' 2. Row 1~, 50열: 모든 행에 기록
    ' ────────────────────────────────────────
    Private Sub LoadTextbookInfo(subjectCode As String)
        ' The sheet is left unchanged below grade 3, for subjects outside textbookSubjects, when
        ' there are no sheets, or when no publisher is stored.
        If thak < 3 Then Return ' 3학년 이상만
        If Array.IndexOf(textbookSubjects, subjectCode) < 0 Then Return
        If fpSpread.Sheets.Count = 0 Then Return

        Dim sheet = fpSpread.ActiveSheet

        ' DB에서 출판사 정보 가져오기
        Dim selectedPub As String = EasyEduDb.GetSetting("검인정_" & thak & "_" & currentSubjectName, "")

        If String.IsNullOrWhiteSpace(selectedPub) Then Return

        ' 47열: 화면 표시 (Row 0)
        If sheet.ColumnCount > 47 Then
            Try
                sheet.Cells(0, 47).Value = selectedPub
                sheet.Cells(0, 47).ForeColor = System.Drawing.Color.FromArgb(192, 57, 43)
                sheet.Cells(0, 47).Font = New System.Drawing.Font("맑은 고딕", 9, System.Drawing.FontStyle.Bold)
            Catch
            End Try
        End If

        ' 50열: Row 1부터 끝까지
        If sheet.ColumnCount > 50 Then
            ' Rows start at 1 so the publisher in row 0, column 47 stays the only visible marker
            ' on the helper row.
            For R As Integer = 1 To sheet.RowCount - 1
                Try
                    sheet.Cells(R, 50).Value = selectedPub
                Catch
                End Try
            Next
        End If
    End Sub

    ' ────────────────────────────────────────
    ' 깨끗한 스타일 적용 (테두리, 센터링, 스크롤바)
    ' ────────────────────────────────────────
    Private Sub ApplyCleanStyle()
        ' Styles every cell individually, so the work grows with rows times columns. The same two
        ' Font objects are shared by all cells.
        If fpSpread.Sheets.Count = 0 Then Return
        Dim sheet = fpSpread.ActiveSheet

        Dim cellFont As New System.Drawing.Font("맑은 고딕", 10)
        Dim headerFont As New System.Drawing.Font("맑은 고딕", 10, System.Drawing.FontStyle.Bold)

        ' 기본 스타일
        sheet.DefaultStyle.Font = cellFont
        sheet.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center

        ' Unlocking the default style leaves cells editable unless a later step locks them.
        sheet.DefaultStyle.Locked = False

        ' 스크롤바는 필요할 때만 표시
        fpSpread.HorizontalScrollBarPolicy = ScrollBarPolicy.AsNeeded
        fpSpread.VerticalScrollBarPolicy = ScrollBarPolicy.AsNeeded

        ' ▼ 모든 셀에 옅은 회색 테두리
        Dim lightBorder As New FarPoint.Win.LineBorder(System.Drawing.Color.FromArgb(228, 233, 238), 1)
        ' The font, alignment and border are set per cell so they override any earlier per-cell
        ' formatting, not just the default style.
        For r As Integer = 0 To sheet.RowCount - 1
            For c As Integer = 0 To sheet.ColumnCount - 1
                Try
                    sheet.Cells(r, c).Font = cellFont
                    sheet.Cells(r, c).VerticalAlignment = CellVerticalAlignment.Center
                    sheet.Cells(r, c).Border = lightBorder
                Catch
                End Try
            Next
        Next

        ' Row 0 (헤더/도우미 행) 스타일
        If sheet.RowCount > 0 Then
            For c As Integer = 0 To sheet.ColumnCount - 1
                Try
                    sheet.Cells(0, c).Font = headerFont
                    sheet.Cells(0, c).BackColor = System.Drawing.Color.FromArgb(235, 242, 250)
                    sheet.Cells(0, c).HorizontalAlignment = CellHorizontalAlignment.Center
                Catch
                End Try
            Next
        End If

        ' ▼ 시트 밖 빈 영역 배경색
        sheet.GrayAreaBackColor = clrSheetBg

    End Sub

    ' ────────────────────────────────────────
    ' 창체 양식 과목인가
    ' ────────────────────────────────────────
    Private Function Is창체양식() As Boolean
        ' [학] 탭은 창체 양식에서 제외
        If currentSubject = "학" Then Return False
        ' The check uses currentSubject only. "학" is excluded first, so it gets the row-0 layout
        ' even if changcheSubjects lists it.
        Return Array.IndexOf(changcheSubjects, currentSubject) >= 0
    End Function

    ' 창체 양식은 Row 0이 도우미/헤더 행.
    ' Is창체양식()==True 일 때 자료는 Row 1부터 시작, 저장도 Row 1부터.
    ' 기타 양식은 Row 0부터 사용.
    Private Function 자료시작행() As Integer
        ' Both helpers return the same offset: 1 for activity-form subjects and 0 otherwise.
        ' Loading and saving must agree, or rows would shift by one on each save.
        Return If(Is창체양식(), 1, 0)
    End Function
    Private Function 저장시작행() As Integer
        Return If(Is창체양식(), 1, 0)
    End Function

End Class
End Namespace
