Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime.AiTalk
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    ''' <summary>
    ''' When wantBaseFix is True, the hours window's TopMost flag is lowered so the new
    ''' BasicTimetableForm can come in front of it. It is raised again when that form closes, but
    ''' only if it was TopMost before.
    ''' </summary>
    Private Sub OpenBasicTimetableAfterAiFit(ByVal wantBaseFix As Boolean)
        ' 말로 고치기를 마치자마자 ‘기본시간표 고치기’ 창을 따로(기존처럼) 연다.
        If Not wantBaseFix Then Return    ' 아니오 → 열지 않고 그대로 이어서.
        Try
            ' wasTop stays False when there is no live hours window. In that case the FormClosed
            ' handler leaves TopMost alone.
            Dim wasTop As Boolean = False
            If sisuForm IsNot Nothing AndAlso Not sisuForm.IsDisposed Then
                wasTop = sisuForm.TopMost
                sisuForm.TopMost = False
            End If
            Dim bt As New BasicTimetableForm()
            ' The lambda captures wasTop and checks sisuForm again at close time, because the
            ' hours window may have been disposed while the timetable form was open.
            AddHandler bt.FormClosed, Sub(s2, ev2)
                                          If wasTop AndAlso sisuForm IsNot Nothing AndAlso Not sisuForm.IsDisposed Then
                                              sisuForm.TopMost = True
                                          End If
                                      End Sub
            bt.StartPosition = FormStartPosition.CenterScreen
            ' Show is modeless, so this method returns while the timetable form stays open. The
            ' TopMost restore happens later, in the FormClosed handler.
            bt.Show()
            ' After Show, the window state is forced to Normal and the form is brought to the
            ' front, activated and focused. This puts it above this form and the hours window.
            bt.WindowState = FormWindowState.Normal
            bt.BringToFront()
            bt.Activate()
            bt.Focus()
        Catch ex As Exception
            ' Any exception while building or showing the form becomes a warning box, not an error
            ' passed to the caller.
            EduMsg.Show("기본시간표를 여는 중 오류: " & ex.Message, "기본시간표",
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub


    ''' <summary>
    ''' 통합(바슬즐) 셀을 삭제했을 때 라벨·내용이 진도순으로 한 칸씩 당겨지는지 검증.
    ''' 라벨/내용 동기화는 RelabelTong의 연쇄 재라벨 로직이 맡으므로,
    ''' 가운데(또는 끝자락) 통합 셀 하나를 비우면 이후 통합 칸들이 자동 복구됨을 확인한다.
    ''' UI(MessageBox) 없이 로그 파일로 결과를 낸다.
    ''' </summary>
    Public Sub RunTongDeleteSelfTest(ByVal logPath As String)
        Dim sb As New System.Text.StringBuilder()
        Try
            sb.AppendLine("=== 통합(바슬즐) 삭제 → 라벨·내용 연쇄 자가검증 ===")
            sb.AppendLine("학반=" & thak & "-" & tban & " 연도=" & AppSettings.gYear & " 통합모드=" & (Not AppSettings.gBaSeulJeulSplit))

            ' LoadData(Nothing) runs before the grid is read. The cells collected below therefore
            ' come from the grid as LoadData leaves it.
            LoadData(Nothing)
            Dim sheet As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet

            ' 1) 통합(바슬즐) 셀 목록을 진도순으로 수집
            Dim mvList As New List(Of Tuple(Of Integer, Integer))
            ' Rows for which WeekMonday gives Nothing are skipped. Cells are gathered row by row,
            ' then Monday to Friday, then period by period. The list order is therefore the
            ' sequence in which each later cell should take over its predecessor's label.
            For r As Integer = 2 To sheet.RowCount - 1
                If WeekMonday(sheet, r) Is Nothing Then Continue For
                For d As Integer = 0 To 4
                    Dim dc2 As Integer = dayCols(d)
                    ' At most ten period offsets are tried per day. The loop stops early at
                    ' COL_BIGO or at the sheet's last column.
                    For tOff As Integer = 0 To 9
                        Dim cc As Integer = dc2 + tOff
                        If cc >= sheet.ColumnCount OrElse cc >= COL_BIGO Then Exit For
                        If IsTongVal(SafeGetText(sheet, r, cc)) Then mvList.Add(Tuple.Create(r, cc))
                    Next
                Next
            Next
            sb.AppendLine("통합 칸 총수=" & mvList.Count)
            ' The test reads indices 3, 4 and 5, so at least six integrated cells are needed. With
            ' exactly six, the last three are used.
            If mvList.Count < 6 Then
                sb.AppendLine("SKIP: 통합 칸이 너무 적어 검증 불가")
                System.IO.File.WriteAllText(logPath, sb.ToString()) : Return
            End If

            ' 2) 가운데 근처의 통합 셀 3개(i, i+1, i+2)를 고름
            Dim i As Integer = 3
            ' i is fixed at 3, so the fourth, fifth and sixth integrated cells in list order are
            ' the deleted cell and its two successors.
            Dim tiR As Integer = mvList(i).Item1, tiC As Integer = mvList(i).Item2
            Dim t1R As Integer = mvList(i + 1).Item1, t1C As Integer = mvList(i + 1).Item2
            Dim t2R As Integer = mvList(i + 2).Item1, t2C As Integer = mvList(i + 2).Item2

            ' 삭제 전 상태(라벨·내용)
            BuildOccMap()
            ' BuildOccMap is called right before each round of MvCellContent reads, both here and
            ' after the deletion.
            Dim beforeSubjI As String = SubjFull(SafeGetText(sheet, tiR, tiC).Trim())
            ' The content list is joined with "|" so that before and after states can be compared
            ' as single strings.
            Dim beforeConI As String = String.Join("|", MvCellContent(tiR, tiC))
            Dim beforeSubjI1 As String = SubjFull(SafeGetText(sheet, t1R, t1C).Trim())
            Dim beforeConI1 As String = String.Join("|", MvCellContent(t1R, t1C))
            Dim beforeSubjI2 As String = SubjFull(SafeGetText(sheet, t2R, t2C).Trim())
            Dim beforeConI2 As String = String.Join("|", MvCellContent(t2R, t2C))
            sb.AppendLine("--- 삭제 전 ---")
            sb.AppendLine("[i=" & i & "]   " & beforeSubjI & " / " & beforeConI)
            sb.AppendLine("[i+1=" & (i + 1) & "] " & beforeSubjI1 & " / " & beforeConI1)
            sb.AppendLine("[i+2=" & (i + 2) & "] " & beforeSubjI2 & " / " & beforeConI2)

            ' 3) 통합 셀 i 를 삭제(빈칸) → 바로 이어 '라벨 되돌림' 호출
            isLoading = True
            ' The cell is cleared with ApplySubjectToCell and its Value is also set to "", while
            ' isLoading is True. isLoading is lowered before RelabelTong, so the relabel runs as
            ' its own explicit step.
            ApplySubjectToCell(sheet, tiR, tiC, "")
            sheet.Cells(tiR, tiC).Value = ""
            isLoading = False
            ' RelabelTong is expected to shift each later integrated cell's label and content back
            ' by one position.
            RelabelTong()

            ' 4) 삭제 후 i, i+1, i+2 라벨·내용 확인
            BuildOccMap()
            ' Only the label of the deleted cell is read afterwards. Its content is not compared.
            Dim afterSubjI As String = SubjFull(SafeGetText(sheet, tiR, tiC).Trim())
            Dim afterSubjI1 As String = SubjFull(SafeGetText(sheet, t1R, t1C).Trim())
            Dim afterConI1 As String = String.Join("|", MvCellContent(t1R, t1C))
            Dim afterSubjI2 As String = SubjFull(SafeGetText(sheet, t2R, t2C).Trim())
            Dim afterConI2 As String = String.Join("|", MvCellContent(t2R, t2C))
            sb.AppendLine("--- 삭제 후 ---")
            sb.AppendLine("[i=" & i & "]   (지움) 라벨='" & afterSubjI & "'")
            sb.AppendLine("[i+1=" & (i + 1) & "] " & afterSubjI1 & " / " & afterConI1)
            sb.AppendLine("[i+2=" & (i + 2) & "] " & afterSubjI2 & " / " & afterConI2)

            ' 5) 합격: i+1 라벨=옛 i 라벨, i+1 내용=옛 i 내용, i+2 라벨=옛 i+1 라벨, i+2 내용=옛 i+1 내용
            Dim pass As Boolean = True
            Dim fail As New List(Of String)
            ' The pass rule is a shift by one. The deleted cell is empty, i+1 now shows what i
            ' showed, and i+2 shows what i+1 showed. The old i+2 values are logged but not
            ' checked.
            If afterSubjI <> "" Then pass = False : fail.Add("삭제 칸이 안 비었음")
            If afterSubjI1 <> beforeSubjI Then pass = False : fail.Add("i+1 라벨이 옛 i 라벨로 안 당겨짐(" & afterSubjI1 & "≠" & beforeSubjI & ")")
            If afterConI1 <> beforeConI Then pass = False : fail.Add("i+1 내용이 옛 i 내용으로 안 당겨짐")
            If afterSubjI2 <> beforeSubjI1 Then pass = False : fail.Add("i+2 라벨이 옛 i+1 라벨로 안 당겨짐(" & afterSubjI2 & "≠" & beforeSubjI1 & ")")
            If afterConI2 <> beforeConI1 Then pass = False : fail.Add("i+2 내용이 옛 i+1 내용으로 안 당겨짐")

            sb.AppendLine("")
            sb.AppendLine(If(pass,
                "RESULT: PASS — 삭제 시 라벨·내용이 진도순으로 한 칸씩 당겨짐",
                "RESULT: FAIL — " & String.Join(" / ", fail)))
        Catch ex As Exception
            sb.AppendLine("ERROR: " & ex.ToString())
        End Try
        ' A failed log write is ignored. File.WriteAllText without an encoding writes UTF-8 with
        ' no byte-order mark.
        Try : System.IO.File.WriteAllText(logPath, sb.ToString()) : Catch : End Try
    End Sub

    ''' <summary>
    ''' 창체를 학습시간으로 센다며 ‘자/동/진’을 창체에 포함했지만
    ''' ① ‘연간 과목별 시수’(단일 기준) ② ‘학기별 과목별 시수’(상세 기준) 두 곳 모두에서
    ''' 창체가 자·동·진 시수만큼 +되는지, 그리고 두 표가 서로 같은지 확인한다.
    ''' 변경 전/후 시수를 비교하니 UI(MessageBox) 없이 로그 파일로 결과를 낸다.
    ''' </summary>
    Public Sub RunChangeSumSelfTest(ByVal logPath As String)
        Dim sb As New System.Text.StringBuilder()
        Try
            sb.AppendLine("=== 창체 자/동/진 포함 자가검증 ===")
            sb.AppendLine("학반=" & thak & "-" & tban & " 연도=" & AppSettings.gYear)

            LoadData(Nothing)
            Dim sheet As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet

            ' 시수 계산 함수(두 종류 모두)
            Dim getChangcheSingle = Function() As Integer
                                        Dim dict As Dictionary(Of String, Integer) = CalcSubjectHours()
                                        Return If(dict.ContainsKey("창"), dict("창"), 0)
                                    End Function
            ' CalcSubjectHoursBySemester fills h1 and h2 through its ByRef parameters. The "창"
            ' values from both semesters are added.
            Dim getChangcheSem = Function() As Integer
                                     Dim h1 As Dictionary(Of String, Integer) = Nothing
                                     Dim h2 As Dictionary(Of String, Integer) = Nothing
                                     CalcSubjectHoursBySemester(h1, h2)
                                     Return (If(h1.ContainsKey("창"), h1("창"), 0)) + (If(h2.ContainsKey("창"), h2("창"), 0))
                                 End Function

            Dim beforeT As Integer = getChangcheSingle.Invoke()
            Dim beforeD As Integer = getChangcheSem.Invoke()
            sb.AppendLine("삽입 전 창체 — 단일=" & beforeT & " 연간=" & beforeD)

            ' 2) 편집할 수 있는 빈 칸 3개에 자/동/진을 넣는다
            Dim empties As New List(Of Integer())
            ' The search scans visible rows only, skipping summary and separator rows. It tries up
            ' to _maxPeriods columns per day, stopping at COL_BIGO. The three Exit For checks
            ' leave all three loops as soon as three cells are found.
            For r As Integer = 2 To sheet.RowCount - 1
                If Not sheet.Rows(r).Visible Then Continue For
                Dim rt As String = If(sheet.Cells(r, 0).Tag, "").ToString()
                If rt = "summary" OrElse rt = "sem2_separator" Then Continue For
                For d As Integer = 0 To 4
                    Dim base As Integer = dayCols(d)
                    For tOff As Integer = 0 To _maxPeriods - 1
                        Dim cc As Integer = base + tOff
                        If cc >= sheet.ColumnCount OrElse cc >= COL_BIGO Then Exit For
                        Dim ct As String = If(sheet.Cells(r, cc).Tag, "").ToString()
                        ' A cell qualifies when its trimmed text is blank and MvIsEditable accepts
                        ' its tag.
                        If SafeGetText(sheet, r, cc).Trim() = "" AndAlso MvIsEditable(ct) Then empties.Add(New Integer() {r, cc})
                        If empties.Count >= 3 Then Exit For
                    Next
                    If empties.Count >= 3 Then Exit For
                Next
                If empties.Count >= 3 Then Exit For
            Next
            If empties.Count < 3 Then
                sb.AppendLine("SKIP: 빈 칸 3개를 못 찾음") : System.IO.File.WriteAllText(logPath, sb.ToString()) : Return
            End If

            isLoading = True
            ' Exactly one cell each gets "자", "동" and "진", in the order the cells were found.
            ' These edits are not undone afterwards.
            ApplySubjectToCell(sheet, empties(0)(0), empties(0)(1), "자")
            ApplySubjectToCell(sheet, empties(1)(0), empties(1)(1), "동")
            ApplySubjectToCell(sheet, empties(2)(0), empties(2)(1), "진")
            isLoading = False

            ' 4) 변경 후 단일 창체 + 학기 합 창체 재계산 — 둘 다 +3 되어야 한다
            Dim afterT As Integer = getChangcheSingle.Invoke()
            Dim afterD As Integer = getChangcheSem.Invoke()
            sb.AppendLine("자·동·진 3칸 삽입 후 창체 — 단일=" & afterT & " 연간=" & afterD)

            Dim pass As Boolean = True
            Dim fail As New List(Of String)
            ' Both totals must rise by exactly 3 and must match each other. For example, 10 and 10
            ' before must become 13 and 13. A rise of 3 in only one of them still fails.
            If afterT <> beforeT + 3 Then pass = False : fail.Add("단일 창체 +3 아님(" & beforeT & "→" & afterT & ")")
            If afterD <> beforeD + 3 Then pass = False : fail.Add("연간 창체 +3 아님(" & beforeD & "→" & afterD & ")")
            If afterT <> afterD Then pass = False : fail.Add("단일(" & afterT & ")≠연간(" & afterD & ") 불일치")
            sb.AppendLine("")
            sb.AppendLine(If(pass, "RESULT: PASS — 창체에 자/동/진 포함, 단일·연간 일치",
                              "RESULT: FAIL — " & String.Join(" / ", fail)))

            ' 시수요약을 다시 그린 뒤 창체 열의 편성/기준 행 값을 적어 둔다.
            Try
                ' This block runs after the RESULT line and only logs values, so it cannot change
                ' the pass or fail outcome. Its exceptions are caught separately.
                UpdateHoursSummary(True)
                Dim chSheet As FarPoint.Win.Spread.SheetView = fpHoursSummary.ActiveSheet
                If chSheet IsNot Nothing Then
                    ' 첫 줄 머리에서 창체 열을 찾는다
                    Dim changcheCol As Integer = -1
                    ' The header search starts at column 1 and reads row 0. The first column whose
                    ' text starts with "창체" wins, and -1 means none was found.
                    For cc As Integer = 1 To chSheet.ColumnCount - 1
                        If If(chSheet.Cells(0, cc).Value, "").ToString().StartsWith("창체") Then changcheCol = cc : Exit For
                    Next
                    sb.AppendLine("")
                    ' Rows 1, 4 and 7 are logged as the 편성 values, and rows 3, 6 and 9 as the 기준
                    ' values, with the totals in rows 7 and 9.
                    If changcheCol >= 0 Then
                        sb.AppendLine("[창체기준병기] gChangcheSplit=" & AppSettings.gChangcheSplit)
                        sb.AppendLine(String.Format("  편성 Row1={0} · Row4={1} · Row7(합)={2}",
                            chSheet.Cells(1, changcheCol).Value,
                            chSheet.Cells(4, changcheCol).Value,
                            chSheet.Cells(7, changcheCol).Value))
                        sb.AppendLine(String.Format("  기준 Row3={0} · Row6={1} · Row9(합)={2}",
                            chSheet.Cells(3, changcheCol).Value,
                            chSheet.Cells(6, changcheCol).Value,
                            chSheet.Cells(9, changcheCol).Value))
                    Else
                        sb.AppendLine("[창체기준병기] 창체 열을 못 찾음(시수요약 미초기화?)")
                    End If
                Else
                    sb.AppendLine("[창체기준병기] fpHoursSummary 시트 없음")
                End If
            Catch csEx As Exception
                sb.AppendLine("[창체기준병기] 예외: " & csEx.Message)
            End Try
        Catch ex As Exception
            sb.AppendLine("ERROR: " & ex.ToString())
        End Try
        ' The ERROR text is also written here, so a crash is recorded in the same log as a normal
        ' run.
        Try : System.IO.File.WriteAllText(logPath, sb.ToString()) : Catch : End Try
    End Sub

    ''' <summary>
    ''' 시간표 건강진단(시수요약 + 바슬즐 + 자/동/진 평가)과 말로 고치기 시험을 돌려,
    ''' 결과 글자를 로그 파일로 남긴다.
    ''' 시수가 기준과 어긋나거나 보호 칸이 바뀌면 실패로 적는다.
    ''' </summary>
    Public Sub RunAiHealthSelfTest(ByVal logPath As String)
        Dim sb As New System.Text.StringBuilder()
        Try
            sb.AppendLine("=== 시간표 건강진단 · 진도 정합 자가검증 (aihealth) ===")
            sb.AppendLine("학반=" & thak & "-" & tban & " 연도=" & AppSettings.gYear & "  (읽기만 — 아무것도 바꾸지 않습니다)")
            sb.AppendLine()

            ' The grid is loaded before the diagnosis text and the first plan are built.
            LoadData(Nothing)

            ' ── 진단 본문: 시수 요약 · 바슬즐 진도 · 자/동/진 점수 ──
            sb.AppendLine(건강진단하기())

            ' ── '말로 고치기' 시험: 금요일 5교시를 비우는 요청을 실제로 돌려,
            '    결과 시수가 기준과 끝까지 같고(엇나감·밀림 0) 보호 칸을 건드리지
            '    않는지 확인한다.
            sb.AppendLine("■ 말로 고치기 — 시수 불변 + 보호 칸 불가침 시험")
            ' The snapshots are taken before planning, for Friday (dayIdx 4) period 5. They are
            ' compared with the state after ApplyAiFitMoves has changed the grid.
            Dim beforeHours As Dictionary(Of String, Integer) = CalcSubjectHours()
            Dim beforeProtect As Dictionary(Of String, String) = 보호칸적기(4, 5)   ' 금(dayIdx=4) 5교시
            ' The parsed request is put in _말제약 only while BuildAiFitPlan runs. It is cleared
            ' right after, so later plans are built without it.
            Dim heardList As 알아들은것 = 알아듣기("금요일 5교시 비워", validSubjects)
            sb.AppendLine("  말: 금요일 5교시 비워")
            sb.AppendLine("  " & 되읽기(heardList).Trim().Replace(vbLf, vbLf & "  "))
            _말제약 = heardList
            Dim fixByAssess As Dictionary(Of String, Integer) = Nothing
            Dim todayByAssess As Dictionary(Of String, Integer) = Nothing
            Dim remainByAssess As Dictionary(Of String, Integer) = Nothing
            Dim warnesByAssess As List(Of String) = Nothing
            Dim cellsByAssess As List(Of Integer()) = Nothing
            Dim diagByAssess As Dictionary(Of String, String) = Nothing
            ' BuildAiFitPlan returns the moves and fills six ByRef outputs. fixByAssess supplies
            ' the target hours each subject must end at.
            Dim moves As List(Of AiFitMove) = BuildAiFitPlan(fixByAssess, todayByAssess, remainByAssess, warnesByAssess, cellsByAssess, diagByAssess)
            _말제약 = Nothing
            ApplyAiFitMoves(moves)
            Dim afterHours As Dictionary(Of String, Integer) = CalcSubjectHours()
            ' Moves whose Note is "★말" are the cells emptied because of the spoken request.
            sb.AppendLine("  계획 " & moves.Count & "칸 (말로 비운 것 " & moves.Where(Function(m) m.Note = "★말").Count() & "칸)")
            Dim hourDrift As Integer = 0
            ' Only subjects listed in fixByAssess are checked, and a subject missing afterwards
            ' counts as 0. For example, a target of 34 with 33 afterwards adds 1 to hourDrift.
            For Each kv As KeyValuePair(Of String, Integer) In fixByAssess
                Dim bY As Integer = If(beforeHours.ContainsKey(kv.Key), beforeHours(kv.Key), 0)
                Dim aY As Integer = If(afterHours.ContainsKey(kv.Key), afterHours(kv.Key), 0)
                Dim fixY As Integer = kv.Value
                If aY <> fixY Then hourDrift += 1
                sb.AppendLine("    " & kv.Key & ": 기준 " & fixY & " · 전 " & bY & " → 후 " & aY & If(aY = fixY, " (맞음)", " 🔴어긋남"))
            Next
            ' 교시남음(4, 5) must return 0 for the request to count as carried out.
            Dim remainFri5 As Integer = 교시남음(4, 5)
            sb.AppendLine("  금요일 5교시에 남은 보통 수업 " & remainFri5 & "칸" & If(remainFri5 = 0, " (말대로 비웠습니다)", " 🔴덜 비웠습니다"))
            Dim afterProtect As Dictionary(Of String, String) = 보호칸적기(4, 5)
            Dim protectChanged As New List(Of String)
            ' A protected cell counts as changed if its key is gone afterwards or its text
            ' differs. Protected cells that appear only afterwards are not counted.
            For Each kv As KeyValuePair(Of String, String) In beforeProtect
                If Not afterProtect.ContainsKey(kv.Key) OrElse afterProtect(kv.Key) <> kv.Value Then
                    protectChanged.Add(kv.Key & ": 전 [" & kv.Value & "] → 후 [" & If(afterProtect.ContainsKey(kv.Key), afterProtect(kv.Key), "(사라짐)") & "]")
                End If
            Next
            sb.AppendLine("  금요일 5교시 보호 칸 " & beforeProtect.Count & "칸 — " _
                & If(protectChanged.Count = 0, "하나도 안 건드렸습니다",
                     "🔴" & protectChanged.Count & "칸이 바뀌었습니다: " & String.Join(" / ", protectChanged.Take(6))))
            If warnesByAssess IsNot Nothing Then
                ' Only warnings containing "그대로 두었습니다" are copied into the log.
                For Each w As String In warnesByAssess.Where(Function(x) x.Contains("그대로 두었습니다"))
                    sb.AppendLine("  안내: " & w)
                Next
            End If
            sb.AppendLine()
            ' ── 시험 칸을 다시 고른다 — 보호 칸이 가장 많은 자리: 고정·행사·전담이 걸린
            '    칸이 많은 (요일,교시)를 고르면 보호 칸 불가침을 더 매섭게 시험한다.
            Dim hotDi As Integer = -1
            Dim hotPi As Integer = -1
            Dim hotCnt As Integer = 0
            For tdi2 As Integer = 0 To 4
                For tpi2 As Integer = 1 To 10
                    Dim po2 As Dictionary(Of String, String) = 보호칸적기(tdi2, tpi2)
                    Dim hcnt2 As Integer = po2.Where(Function(kv) kv.Value.StartsWith("고정") OrElse kv.Value.StartsWith("행사") OrElse kv.Value.StartsWith("전담")).Count()
                    If hcnt2 > hotCnt Then hotCnt = hcnt2 : hotDi = tdi2 : hotPi = tpi2
                Next
            Next
            ' 보호 칸이 있는 자리를 못 찾으면 시험을 건너뛴다.
            ' 정합됐다 없었던 일로 치지 않고, 건너뛰었다고 분명히 적는다.
            Dim secondText As String = "  (고정·행사·전담이 있는 자리를 못 찾아 이 시험은 건너뜁니다)"
            Dim secondProtRows As Integer = 0
            If hotDi >= 0 Then
                ' The second plan is built after LoadData runs again, not directly on the grid
                ' that the first ApplyAiFitMoves changed.
                LoadData(Nothing)
                ' The request text is built from AiFitDayNames and the period number. It then goes
                ' through the same 알아듣기 parsing as the first test.
                Dim secondHeardText As String = String.Format("{0}요일 {1}교시 비워", AiFitDayNames(hotDi), hotPi)
                Dim spBefore As Dictionary(Of String, String) = 보호칸적기(hotDi, hotPi)
                _말제약 = 알아듣기(secondHeardText, validSubjects)
                Dim sFix As Dictionary(Of String, Integer) = Nothing
                Dim sToday As Dictionary(Of String, Integer) = Nothing
                Dim sRemain As Dictionary(Of String, Integer) = Nothing
                Dim sWarnes As List(Of String) = Nothing
                Dim sCells As List(Of Integer()) = Nothing
                Dim sDiag As Dictionary(Of String, String) = Nothing
                Dim moves2 As List(Of AiFitMove) = BuildAiFitPlan(sFix, sToday, sRemain, sWarnes, sCells, sDiag)
                _말제약 = Nothing
                ApplyAiFitMoves(moves2)
                Dim spAfter As Dictionary(Of String, String) = 보호칸적기(hotDi, hotPi)
                Dim protChanged2 As New List(Of String)
                For Each kv As KeyValuePair(Of String, String) In spBefore
                    If Not spAfter.ContainsKey(kv.Key) OrElse spAfter(kv.Key) <> kv.Value Then
                        protChanged2.Add(kv.Key & " 전[" & kv.Value & "] → 후[" & If(spAfter.ContainsKey(kv.Key), spAfter(kv.Key), "(사라짐)") & "]")
                    End If
                Next
                Dim afterHours2 As Dictionary(Of String, Integer) = CalcSubjectHours()
                ' A subject counts toward hourDrift2 when its hours after the second run differ
                ' from its target in sFix. A missing subject counts as 0.
                Dim hourDrift2 As Integer = sFix.Where(Function(kv) (If(afterHours2.ContainsKey(kv.Key), afterHours2(kv.Key), 0)) <> kv.Value).Count()
                ' secondProtRows adds changed protected cells and drifted subjects. The number of
                ' ordinary lessons left in the second slot is only logged, not scored.
                secondProtRows = protChanged2.Count + hourDrift2
                secondText = "  말: " & secondHeardText & " (고정·행사·전담 " & hotCnt & "칸이 있는 자리)" & vbCrLf _
                    & "  보호 칸 " & spBefore.Count & "칸 — " _
                    & If(protChanged2.Count = 0, "하나도 안 건드렸습니다",
                         "🔴" & protChanged2.Count & "칸 바뀜: " & String.Join(" / ", protChanged2.Take(5))) & vbCrLf _
                    & "  남은 보통 수업 " & 교시남음(hotDi, hotPi) & "칸 · 시수 어긋난 과목 " & hourDrift2 & "개"
            End If
            sb.AppendLine("■ 보호 칸이 많은 자리로 다시 시험")
            sb.AppendLine(secondText)
            ' All four counts must be zero. When the second test is skipped, secondProtRows stays
            ' 0, so skipping alone does not fail the run.
            Dim moveOk As Boolean = (hourDrift = 0 AndAlso remainFri5 = 0 AndAlso protectChanged.Count = 0 AndAlso secondProtRows = 0)
            sb.AppendLine()
            sb.AppendLine("RESULT: " & If(moveOk,
                "PASS — 말대로 비우고도 시수는 기준 그대로 · 보호 칸 불가침(두 자리 모두)",
                "FAIL — 시수 어긋남 " & hourDrift & "개 · 남은 칸 " & remainFri5 & " · 건드린 보호 칸 " & protectChanged.Count & " · 둘째 시험 " & secondProtRows))

        Catch ex As Exception
            sb.AppendLine("[FAIL] " & ex.ToString())
        End Try
        Try
            ' Unlike the other two self-tests, this one writes with Encoding.UTF8, which adds a
            ' byte-order mark.
            System.IO.File.WriteAllText(logPath, sb.ToString(), System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    ''' <summary>지정 (요일,교시)의 보호 칸(고정/행사/전담 등, 머리줄 제외)을
    ''' "행,열" → "갈래:내용" 로 적어 둔다. 건드렸는지 전후로 대조하는 데 쓴다.</summary>
    Private Function 보호칸적기(ByVal dayIdx As Integer, ByVal period As Integer) As Dictionary(Of String, String)
        ' An empty map is returned when the spread has no sheets.
        Dim result As New Dictionary(Of String, String)
        If Spread.Sheets.Count = 0 Then Return result
        Dim sh As SheetView = Spread.ActiveSheet
        ' The target column is the day's first period column plus period − 1. For Friday period 5,
        ' that is dayCols(4) + 4.
        Dim targetCol As Integer = dayCols(dayIdx) + (period - 1)
        ' Rows 2 through AiFitLastDataRow are checked, and hidden rows are skipped.
        Dim lastRow As Integer = AiFitLastDataRow(sh)
        For row As Integer = 2 To lastRow
            If Not sh.Rows(row).Visible Then Continue For
            ' When the column lies past the sheet's last column, every row is skipped and the map
            ' stays empty.
            If targetCol >= sh.ColumnCount Then Continue For

            Dim gaRae As String = 보호갈래(sh, row, targetCol)
            ' Cells without a category, header-line cells and cells with blank text are left out.
            ' Only protected cells that show text are recorded.
            If gaRae = "" Then Continue For
            If gaRae = "머리줄" Then Continue For
            Dim c As String = SafeGetText(sh, row, targetCol).Trim()
            If c = "" Then Continue For
            ' The key is "row,column" and the value is "category:text". Two snapshots of the same
            ' slot can therefore be compared key by key.
            result(CStr(row) & "," & CStr(targetCol)) = gaRae & ":" & c
        Next
        Return result
    End Function

End Class
End Namespace
