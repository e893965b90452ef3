' Implements the command handlers of the basic timetable form: copying this class's timetable to
' the other classes of the same grade, printing, and pulling specialist-teacher periods from the
' server into both semester grids. It also contains a log-only check that saves, reloads and
' compares the grids, and the controls that switch between single-semester and dual-semester
' layouts. The fpMain grid holds the first semester and fpMain2 the second. Handlers share the
' form fields thak, tban, tyear, hakki, isDualMode and the dirty flags. The specialist-cell maps
' _jCell1 and _jCell2 link the grids to the comparison steps.
Imports FarPoint.Win.Spread

Namespace Forms
    Partial Public Class BasicTimetableForm
        Inherits EduXtraForm

        Private Sub OnSaveAs()
            Try
                ' ── 같은 학년의 자기 반을 뺀 대상 반 목록 구성 ──
                Dim targetBans As New List(Of String)
                ' Each class entry is a tuple of grade and class number. Only classes whose grade
                ' equals thak and whose number differs from tban are kept, formatted as keys such
                ' as "3학년2반".
                For Each c In DevExpress.WindowsMailClient.Win.Modules.Sijeong.SijeongStore.학급목록()
                    ' 같은 학년, 다른 반
                    If c.Item1 = CInt(Val(CStr(thak))) AndAlso c.Item2 <> CInt(Val(CStr(tban))) Then
                        targetBans.Add($"{thak}학년{c.Item2}반")
                    End If
                Next

                ' With no other class in the grade, nothing is saved and no confirmation is asked.
                If targetBans.Count = 0 Then
                    Utils.EduMsg.Show("저장할 다른 반이 없습니다.", "알림",
                                  MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                Dim msg = "다른 " & targetBans.Count & "개 반에 덮어씁니다. 계속할까요?"
                Dim dr = Utils.EduMsg.Show(msg, "★다른반 저장",
                                  MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If dr <> DialogResult.Yes Then Return

                ' ── 각 반에 저장하되 전담 칸은 자기 화면 값 대신
                '    대상 반의 서버 전담 과목으로 덮어 쓴다.
                '    저장 후 현재 선택 반 복원 ──
                Dim savedBan = tban
                ' Passed ByRef to 전담덮기 for both semesters of every target class, so it totals
                ' every cell that was changed or added across the whole run.
                Dim fixedCnt As Integer = 0
                Try
                    ' Both grids are read into tables once, before the loop. Every target class
                    ' gets the same source data, and only its own specialist cells differ.
                    Dim dt1 = BuildDataTable(fpMain)
                    Dim dt2 = BuildDataTable(fpMain2)
                    For Each tgtKey In targetBans
                        ' The class number is taken back out of the key built above. For "3학년2반"
                        ' the group captures "2". A key that does not match is skipped rather than
                        ' failing the whole run.
                        Dim m = System.Text.RegularExpressions.Regex.Match(tgtKey, "(\d+)반")
                        If Not m.Success Then Continue For
                        Dim tgtBan = Integer.Parse(m.Groups(1).Value)
                        ' The target's specialist periods overwrite the matching cells of this
                        ' table before saving. The source table itself is not modified because
                        ' 전담덮기 works on a copy.
                        DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Save기본시간표(thak, tgtBan, "1학기", Me.tyear,
                                                   전담덮기(dt1, tgtBan, "1학기", fixedCnt))
                        DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Save기본시간표(thak, tgtBan, "2학기", Me.tyear,
                                                   전담덮기(dt2, tgtBan, "2학기", fixedCnt))
                    Next
                Finally
                    ' Runs even if a save throws, so tban holds its value from before the loop
                    ' when the outer handler shows the error.
                    tban = savedBan
                End Try
                Utils.EduMsg.Show(targetBans.Count & "개 반에 저장했습니다.", "완료",
                                  MessageBoxButtons.OK, MessageBoxIcon.Information)

            Catch ex As Exception
                ' Any failure, including one in the middle of the loop, ends up here. Classes
                ' saved before the failure stay saved.
                Utils.EduMsg.Show("다른반 저장 실패: " & ex.Message, "오류",
                                  MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' 다른 반 저장 시: 대상 반의 서버 전담 칸을 자기 화면 값 위에 덮어 쓴다.
        ''' 없는 칸은 새 행으로 추가한다. 실패하면 원본을 그대로 돌려준다.
        ''' </summary>
        Private Function 전담덮기(src As DataTable, targetBan As Integer, semHakki As String,
                               ByRef fixedCnt As Integer) As DataTable
            ' Any exception while loading or merging falls back to returning src unchanged, so one
            ' class's save still goes ahead with this screen's values.
            Try
                ' The result is keyed by a tuple of zero-based day index and zero-based period,
                ' and each value holds the subject as the server names it plus a room.
                Dim jd = DevExpress.WindowsMailClient.Win.Modules.Jeondam.MyClassJeondam.Load(CInt(Val(CStr(thak))), targetBan, semHakki, tyear)
                If jd Is Nothing OrElse jd.Count = 0 Then Return src
                Dim dayMap() As String = {"월", "화", "수", "목", "금"}
                ' Only the copy is edited, because the same src table is reused for every target
                ' class in OnSaveAs.
                Dim t = src.Copy()
                For Each kv In jd
                    ' The period is made one-based to match the 교시 column. For example, key (2, 3)
                    ' maps to dayMap(2) "수" and period 4.
                    Dim d = kv.Key.Item1, p = 1 + kv.Key.Item2
                    ' Keys outside the 5-day by 8-period grid are ignored instead of producing
                    ' rows the grid cannot show.
                    If d < 0 OrElse d > 4 OrElse p < 1 OrElse p > 8 Then Continue For
                    Dim 표기 = 전담과목표기(kv.Value.Item1)
                    ' A server subject with no display form is skipped, so the cell keeps whatever
                    ' this screen had.
                    If 표기 = "" Then Continue For
                    Dim found = False
                    For Each dr As DataRow In t.Rows
                        If dr("요일").ToString() = dayMap(d) AndAlso Convert.ToInt32(dr("교시")) = p Then
                            ' The counter only rises when the text actually changes. A cell that
                            ' already shows the specialist subject counts as found without being
                            ' counted.
                            If dr("과목명").ToString() <> 표기 Then dr("과목명") = 표기 : fixedCnt += 1
                            found = True : Exit For
                        End If
                    Next
                    ' No row exists for that day and period, so one is added with just the day,
                    ' period and subject set.
                    If Not found Then
                        Dim nr = t.NewRow()
                        nr("요일") = dayMap(d) : nr("교시") = p : nr("과목명") = 표기
                        t.Rows.Add(nr) : fixedCnt += 1
                    End If
                Next
                Return t
            Catch
                Return src
            End Try
        End Function

        Private Sub OnPrint()
            Try
                ' Nothing to print when the grid has no sheets.
                If fpMain.Sheets.Count = 0 Then Return
                Dim pi As New PrintInfo()
                pi.ShowPrintDialog = True
                ' The header is built from the current year, semester, grade and class, so it
                ' reflects the selection at print time.
                pi.Header = $"{tyear}학년도 {hakki} {thak}학년 {tban}반 기본시간표"
                fpMain.ActiveSheet.PrintInfo = pi
                fpMain.PrintSheet(0)
            Catch ex As Exception
                Utils.EduMsg.Show("인쇄 실패: " & ex.Message, "오류",
                                  MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' 특별실/전담: 서버에서 내 반 전담 수업을 가져와 1·2학기 화면 칸에 반영하고,
        ''' 배정 특별실을 표시한 뒤 합계 행을 다시 계산한다.
        ''' 실제 DB 저장은 하지 않는다 — 이후 [저장]해야 확정.
        ''' </summary>
        Private Sub OnSpecialRoom()
            ' Without the server API nothing is loaded and the grids are left untouched.
            If Not Services.EduApiClient.UseServerApi() Then
                Utils.EduMsg.Show("지금은 전담 시간표를 받을 수 없습니다.", "특별실 / 전담",
                                  MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' 1학기·2학기 양쪽에 전담 칸 반영
            Dim n1 As Integer = Apply전담칸(fpMain, "", _jCell1)
            Dim n2 As Integer = Apply전담칸(fpMain2, "", _jCell2)
            ' 배정 특별실 표식
            Apply배정특별실()
            Dim total = n1 + n2
            ' Zero in both semesters means the class has no specialist lessons. The dirty flags
            ' are left alone, so the grids are not treated as changed.
            If total = 0 Then
                Utils.EduMsg.Show(
                    $"{thak}학년 {tban}반 전담 수업이 없습니다.",
                    "특별실 / 전담", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' Both semesters are flagged dirty and their summary rows recomputed, because
                ' cells changed on screen but nothing has been written to the database yet.
                isDirty = True : isDirty2 = True
                RefreshSummary(1)
                RefreshSummary(2)
                Utils.EduMsg.Show(
                    $"전담 수업을 받아왔습니다(1학기 {n1}칸 · 2학기 {n2}칸) — [저장]해야 확정됩니다.",
                    "특별실 / 전담", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        ''' <summary>
        ''' 기본시간표 전담 일원화 흐름을 UI 없이 순서대로 실행해 검증하고
        ''' 결과를 basicjeondam_verify.log에 남긴다.
        ''' </summary>
        Public Sub VerifyJeondamInsert()
            Dim sb As New System.Text.StringBuilder()
            Try
                ' Every step is written into sb, and an exception that escapes the core is
                ' appended as a fatal line. That way the log file is still written with whatever
                ' was collected.
                Me.VerifyJeondamInsertCore(sb)
            Catch ex As Exception
                sb.AppendLine("치명 오류: " & ex.ToString())
            End Try
            ' Failure to write the log is swallowed, so the check never raises to its caller.
            Try
                IO.File.WriteAllText(
                    IO.Path.Combine(Application.StartupPath, "basicjeondam_verify.log"),
                    sb.ToString(), System.Text.Encoding.UTF8)
            Catch
            End Try
        End Sub

        Private Sub VerifyJeondamInsertCore(sb As System.Text.StringBuilder)
            sb.AppendLine("=== 115 기본시간표 전담 일원화 검증 " & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
            sb.AppendLine("신분: " & AppSettings.gCity & " / " & AppSettings.gSchool & " " & thak & "-" & tban)
            sb.AppendLine("서버사용: " & CStr(Services.EduApiClient.UseServerApi()) &
                          " · 창체분리: " & CStr(AppSettings.gChangcheSplit) &
                          " · 격리DB: " & CStr(System.Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") = "1"))
            sb.AppendLine("DB: " & DevExpress.WindowsMailClient.Win.Data.EasyEduDb.DbPath)
            sb.AppendLine()

            Dim dayNames() As String = {"월", "화", "수", "목", "금"}

            ' ⓪ 서버 연결 확인 — 현재 설정 학교의 전담교사 조회 개수를 남긴다.
            Try
                Dim sch = If(AppSettings.gSchool, "")
                ' The school name gets the suffix appended when missing before the server lookup.
                ' An empty name is sent as is.
                If sch <> "" AndAlso Not sch.EndsWith("초등학교") Then sch &= "초등학교"
                Dim tList = Services.EduApiClient.TukTeacherLoad(If(AppSettings.gCity, ""), sch, Me.tyear)
                sb.AppendLine("⓪ 서버(EduApiClient) 전담교사 조회: " &
                              If(tList Is Nothing, "실패(Nothing) — 서버에 못 닿음", tList.Count & "명"))
            Catch ex As Exception
                sb.AppendLine("⓪ 서버 조회 예외: " & ex.Message)
            End Try

            ' 검증용 전담 흉내 설정(EASYEDU_JEONDAMFAKE)이 있으면 기록한다.
            Dim fake = If(System.Environment.GetEnvironmentVariable("EASYEDU_JEONDAMFAKE"), "")
            If fake <> "" Then sb.AppendLine("⓪ [검증용 전담 흉내] " & fake)
            sb.AppendLine()

            ' ① 내 반 전담 칸 — 서버 과목 / 화면 표기 / 특별실
            For Each sem In New String() {"1학기", "2학기"}
                Dim jd = LoadMyClassJeondamRooms(sem)
                sb.AppendLine("① [" & sem & "] 전담 칸 " & If(jd Is Nothing, 0, jd.Count) & "개")
                If jd Is Nothing Then Continue For
                For Each kv In jd
                    ' The day index is clamped to 0–4 so an out-of-range key cannot index past the
                    ' day name array in the log.
                    sb.AppendLine("     " & dayNames(Math.Max(0, Math.Min(4, kv.Key.Item1))) & " " & (kv.Key.Item2 + 1) & "교시 · " &
                                  "서버과목[" & kv.Value.Item1 & "] → 화면표기[" & 전담과목표기(kv.Value.Item1) & "] " &
                                  "특별실[" & kv.Value.Item2 & "]")
                Next
            Next
            sb.AppendLine()

            ' ② 화면 전 칸 스냅샷 — 이후 장면에서 저장 전/후 대조에 쓴다.
            Dim snap1 = DumpGrid(fpMain, "1학기", sb)
            Dim snap2 = DumpGrid(fpMain2, "2학기", sb)
            sb.AppendLine()

            ' ③ 화면 주당시수 — 기준과 나란히
            sb.AppendLine("③ 주당시수(화면)")
            DumpCounts(fpMain, "1학기", sb)
            DumpCounts(fpMain2, "2학기", sb)
            sb.AppendLine()

            ' ④ 저장 왕복 — 저장본의 전담 칸이 서버 전담 과목 표기와 일치하는지 확인한다.
            sb.AppendLine("④ 저장 왕복")
            Try
                ' Grids are normalized and the skipped-cell counter reset before saving, so the
                ' count logged below belongs to this save only.
                NormalizeGridSubjects(fpMain)
                NormalizeGridSubjects(fpMain2)
                skipped창체 = 0
                SaveGridToDb(fpMain, "1학기")
                SaveGridToDb(fpMain2, "2학기")
                sb.AppendLine("   저장 완료(모드 어긋나 거른 '창체' 칸 " & skipped창체 & "개)")
            Catch ex As Exception
                sb.AppendLine("   저장 실패: " & ex.Message)
            End Try
            For Each sem In New String() {"1학기", "2학기"}
                Try
                    Dim dt = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get기본시간표(thak, tban, sem, tyear)
                    Dim dbm As New Dictionary(Of String, String)
                    For Each r As DataRow In dt.Rows
                        ' Saved rows are keyed by day name plus period, e.g. "수4", the same form
                        ' step ④ builds from the specialist keys.
                        dbm(r("요일").ToString() & CStr(Convert.ToInt32(r("교시")))) = r("과목명").ToString().Trim()
                    Next
                    Dim jd2 = LoadMyClassJeondamRooms(sem)
                    Dim matchCnt = 0, mismatchCnt = 0
                    If jd2 IsNot Nothing Then
                        For Each kv In jd2
                            Dim cell = dayNames(Math.Max(0, Math.Min(4, kv.Key.Item1))) & CStr(1 + kv.Key.Item2)
                            Dim expect = 전담과목표기(kv.Value.Item1)
                            ' A specialist cell with no saved row is reported as "(없음)" and counts
                            ' as a mismatch.
                            Dim actual As String = If(dbm.ContainsKey(cell), dbm(cell), "(없음)")
                            If actual = expect Then matchCnt += 1 Else mismatchCnt += 1
                            sb.AppendLine("   [" & sem & "] " & cell & " 저장본[" & actual & "] 전담[" & expect & "] → " &
                                          If(actual = expect, "맞음", "어긋남"))
                        Next
                    End If
                    sb.AppendLine("   [" & sem & "] 전담 칸 저장 일치 " & matchCnt & " · 어긋남 " & mismatchCnt)
                Catch ex As Exception
                    sb.AppendLine("   [" & sem & "] 저장본 확인 실패: " & ex.Message)
                End Try
            Next
            sb.AppendLine()

            ' ⑤ 저장 전/후 대조 — 전담 칸을 뺀 담임 칸이 한 칸도 달라지지 않아야 한다.
            '    화면 전 칸 문자열을 저장 직전 스냅샷과 대조한다.
            sb.AppendLine("⑤ 저장 전/후 전 칸 대조(담임 칸 불변 확인)")
            ' Specialist cells recorded in _jCell1 and _jCell2 are excluded, so only the homeroom
            ' cells are checked for changes.
            Dim j1 = CompareGrid(snap1, fpMain, "1학기", _jCell1, sb)
            Dim j2 = CompareGrid(snap2, fpMain2, "2학기", _jCell2, sb)
            sb.AppendLine("   담임 칸이 바뀐 곳: " & (j1 + j2) & "곳")

            ' ⑥ 다시 열기 — 서버가 끊긴 상황을 흉내(전담 0건)로 저장본을 그린다. 전담으로
            '    저장된 칸이 서버 없이도 화면에 보이고, 저장 직전과 일치하는지 본다.
            sb.AppendLine()
            sb.AppendLine("⑥ 다시 열기(서버 끊김 흉내 — 전담 0건)")
            ' Stays 0 only when the reload succeeds with no differences. A failure sets it to -1,
            ' which also makes the final result FAIL.
            Dim re As Integer = 0
            Try
                ' The reload uses an empty specialist map, so any specialist cell that reappears
                ' must come from the saved rows alone.
                Dim emptyMap As New Dictionary(Of Point, String)
                InitMainGrid() : InitMain2Grid()
                LoadFromDb("1학기", fpMain, emptyMap)
                LoadFromDb("2학기", fpMain2, emptyMap)
                DumpGrid(fpMain, "1학기(다시열기)", sb)
                DumpGrid(fpMain2, "2학기(다시열기)", sb)
                DumpCounts(fpMain, "1학기(다시열기)", sb)
                DumpCounts(fpMain2, "2학기(다시열기)", sb)
                ' Nothing is passed as the cell map, so every cell, specialist ones included, must
                ' match the snapshot.
                re = CompareGrid(snap1, fpMain, "1학기(다시열기)", Nothing, sb) +
                     CompareGrid(snap2, fpMain2, "2학기(다시열기)", Nothing, sb)
                sb.AppendLine("   저장 직전 화면과 다른 칸: " & re & "곳 (0이어야 한다)")
            Catch ex As Exception
                re = -1
                sb.AppendLine("   다시 열기 실패: " & ex.Message)
            End Try
            sb.AppendLine()

            ' PASS needs both zero homeroom changes in step ⑤ and zero differences on reload in
            ' step ⑥.
            sb.AppendLine("결과: " & If(j1 + j2 = 0 AndAlso re = 0, "PASS",
                                "FAIL(담임 칸 변경 " & (j1 + j2) & "곳 · 다시열기 어긋남 " & re & "곳)"))
        End Sub

        ''' <summary>한 시트의 전 칸(8교시×5요일)을 기록하고 로그에 남긴다. 대조용 스냅샷.</summary>
        Private Function DumpGrid(fp As FpSpread, sem As String, sb As System.Text.StringBuilder) As String(,)
            ' Sized 9 by 6 so period 1–8 and weekday column 1–5 index directly. Row 0 and column 0
            ' stay Nothing.
            Dim snap(8, 5) As String
            ' A missing or empty grid returns an all-Nothing snapshot without logging. CompareGrid
            ' treats Nothing entries as empty text.
            If fp Is Nothing OrElse fp.Sheets.Count = 0 Then Return snap
            Dim sh = fp.ActiveSheet
            sb.AppendLine("② [" & sem & "] 화면 전 칸")
            For period = 1 To 8
                Dim line = "     " & period & "교시 |"
                For col = 1 To 5
                    Dim v = SafeGet(sh, period, col).Trim()
                    snap(period, col) = v
                    ' Empty cells print as "·" and values are padded to 8 characters so the logged
                    ' rows line up as a table.
                    line &= " " & (If(v = "", "·", v)).PadRight(8) & "|"
                Next
                sb.AppendLine(line)
            Next
            Return snap
        End Function

        ''' <summary>화면 주당시수 — 합계 그룹별 배정 칸 수를 기준 시수와 나란히 기록</summary>
        Private Sub DumpCounts(fp As FpSpread, sem As String, sb As System.Text.StringBuilder)
            If fp Is Nothing OrElse fp.Sheets.Count = 0 Then Return
            Dim sh = fp.ActiveSheet
            ' Counts start at zero for every non-blank summary subject, so subjects with no cells
            ' still appear in the log.
            Dim kijunMap = GetKijunMap()
            Dim counts As New Dictionary(Of String, Integer)
            For Each s In GetSummarySubjectList()
                If s.Trim() <> "" Then counts(s.Trim()) = 0
            Next
            For period = 1 To 8
                For col = 1 To 5
                    Dim v = SafeGet(sh, period, col).Trim()
                    If v = "" Then Continue For
                    ' Each non-empty cell is counted under its summary group. Values whose group
                    ' is blank or not in the list are not counted.
                    Dim grp = MapToSummaryGroup(v)
                    If grp <> "" AndAlso counts.ContainsKey(grp) Then counts(grp) += 1
                Next
            Next
            Dim line = "   [" & sem & "] "
            For Each kv In counts
                ' A group without a reference value is shown with 기준0.
                Dim kjNum As Integer = If(kijunMap.ContainsKey(kv.Key), kijunMap(kv.Key), 0)
                line &= kv.Key & " " & kv.Value & "(기준" & kjNum & ")  "
            Next
            sb.AppendLine(line)
        End Sub

        ''' <summary>
        ''' 저장 전/후 대조. snap(저장 직전 화면)과 현재 화면을 jCells(전담 칸)을 뺀
        ''' 칸마다 문자열로 비교해 다른 칸 수를 돌려준다.
        ''' </summary>
        Private Function CompareGrid(snap As String(,), fp As FpSpread, sem As String,
                                     jCells As Dictionary(Of Point, String), sb As System.Text.StringBuilder) As Integer
            Dim cnt = 0
            ' A missing grid or snapshot returns 0, which callers count as no difference.
            If fp Is Nothing OrElse fp.Sheets.Count = 0 OrElse snap Is Nothing Then Return 0
            Dim sh = fp.ActiveSheet
            For period = 1 To 8
                For col = 1 To 5
                    ' Cell keys are Points with X as the column and Y as the period. That order
                    ' must match how the maps were filled, or specialist cells would be compared
                    ' too.
                    If jCells IsNot Nothing AndAlso jCells.ContainsKey(New Point(col, period)) Then Continue For
                    Dim b = SafeGet(sh, period, col).Trim()
                    ' A Nothing snapshot entry is compared as empty, so a blank cell on screen
                    ' matches it.
                    If (If(snap(period, col), "")) <> b Then
                        ' The logged column is col minus one, so the first weekday column prints
                        ' as 0.
                        sb.AppendLine("   [" & sem & "] " & period & "교시 " & (col - 1) &
                                      "열: [" & snap(period, col) & "] → [" & b & "]")
                        cnt += 1
                    End If
                Next
            Next
            Return cnt
        End Function

        ''' <summary>
        ''' 학기 전환: 현재 학기를 바꾸고 학기 버튼과 제목을 갱신한다.
        ''' </summary>
        Private Sub OnSemesterChanged(newHakki As String)
            ' Only the field, buttons and title change here. Switching layouts or reloading grids
            ' is left to the caller.
            hakki = newHakki
            UpdateSemesterButtons()  ' 학기 버튼 시각 피드백
            UpdateTitleText()  ' 제목 텍스트 갱신
        End Sub

        ''' <summary>
        ''' 모드(1학기/2학기/1+2학기)에 맞춰 학기 버튼 색을 토글.
        ''' 선택된 모드 버튼은 흰 배경·파란 글자, 나머지는 파란 배경·흰 글자.
        ''' </summary>
        Private Sub UpdateSemesterButtons()
            Dim selBack = Color.White
            Dim selFore = Color.FromArgb(47, 111, 180)
            Dim normBack = Color.FromArgb(47, 111, 180)
            Dim normFore = Color.White

            ' In dual mode neither single-semester button is highlighted, whatever hakki holds.
            Dim s1Sel = (Not isDualMode AndAlso hakki = "1학기")
            Dim s2Sel = (Not isDualMode AndAlso hakki = "2학기")
            Dim both = isDualMode

            btnSem1.BackColor = If(s1Sel, selBack, normBack)
            btnSem1.ForeColor = If(s1Sel, selFore, normFore)
            btnSem2.BackColor = If(s2Sel, selBack, normBack)
            btnSem2.ForeColor = If(s2Sel, selFore, normFore)
            btnSem12.BackColor = If(both, selBack, normBack)
            btnSem12.ForeColor = If(both, selFore, normFore)
        End Sub

        ''' <summary>
        ''' 제목과 학년도·학급·담임 정보 라벨을 갱신.
        ''' </summary>
        Private Sub UpdateTitleText()
            lblTitle.Text = "기본시간표 작성"
            Dim tc As String = If(AppSettings.gTeacher, "")
            Dim info = $"{tyear}학년도   {thak}학년 {tban}반"
            If tc <> "" Then info &= "   담임 " & tc
            lblGrade.Text = info
        End Sub

        Private Sub ApplyDualLayout()
            isDualMode = True
            ' Grades 1 and 2 use a narrower window. For example, thak 2 gives a 1112-wide client
            ' area with 528-wide right panels, while grade 3 and above get 1400 and 686.
            Dim isNarrow = (thak <= 2)
            Dim winW = If(isNarrow, 1112, 1400)
            Dim halfW = If(isNarrow, 528, 686)

            ' The width is only set when it differs, and the height is kept.
            If ClientSize.Width <> winW Then
                ClientSize = New Size(winW, ClientSize.Height)
            End If

            ' Layout is suspended on both containers while dock, width and padding change, then
            ' resumed together so the panels are arranged once.
            mainPanel.SuspendLayout()
            summaryPanel.SuspendLayout()

            ' 우측 2학기는 고정 폭, 좌측 1학기는 나머지 공간
            pnlSem2.Visible = True
            ' The right-docked panel gets a fixed half width and the fill-docked panel takes what
            ' remains. The 1-pixel paddings on the facing sides leave a 2-pixel gap between the
            ' semesters.
            pnlSem2.Dock = DockStyle.Right
            pnlSem2.Width = halfW
            pnlSem2.Padding = New Padding(1, 0, 0, 0)

            pnlSem1.Visible = True
            pnlSem1.Dock = DockStyle.Fill
            pnlSem1.Padding = New Padding(0, 0, 1, 0)

            ' 요약행 표도 같은 배치
            pnlSummary2.Visible = True
            pnlSummary2.Dock = DockStyle.Right
            pnlSummary2.Width = halfW
            pnlSummary2.Padding = New Padding(1, 0, 0, 0)

            pnlSummary1.Visible = True
            pnlSummary1.Dock = DockStyle.Fill
            pnlSummary1.Padding = New Padding(0, 0, 1, 0)

            summaryPanel.ResumeLayout(True)
            mainPanel.ResumeLayout(True)
            PerformLayout()
            ' isDualMode was set to true at the top, so the combined-semester button is shown as
            ' selected.
            UpdateSemesterButtons()
        End Sub

        Private Sub ApplySingleLayout(semHakki As String)
            ' hakki is set here, so the button update at the end highlights the chosen semester.
            isDualMode = False
            hakki = semHakki
            mainPanel.SuspendLayout()
            If semHakki = "1학기" Then
                pnlSem2.Visible = False
                pnlSem1.Visible = True
                pnlSem1.Dock = DockStyle.Fill
                ' Padding is cleared because the single visible panel fills the whole area and has
                ' no neighbour to separate from.
                pnlSem1.Padding = New Padding(0)  ' 단일 모드: 여백 제거, 풀 폭
            Else
                pnlSem1.Visible = False
                pnlSem2.Visible = True
                pnlSem2.Dock = DockStyle.Fill
                pnlSem2.Padding = New Padding(0)
            End If
            ' 요약행 표도 단일 학기 모드면 해당 학기만 풀 폭으로
            If pnlSummary2 IsNot Nothing Then
                If semHakki = "1학기" Then
                    pnlSummary2.Visible = False
                    pnlSummary1.Visible = True
                    pnlSummary1.Dock = DockStyle.Fill
                    pnlSummary1.Padding = New Padding(0)
                Else
                    pnlSummary1.Visible = False
                    pnlSummary2.Visible = True
                    pnlSummary2.Dock = DockStyle.Fill
                    pnlSummary2.Padding = New Padding(0)
                End If
            End If
            mainPanel.ResumeLayout(True)
            UpdateSemesterButtons()
        End Sub

    End Class
End Namespace
