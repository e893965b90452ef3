Imports System.IO
Imports System.Text
Imports System.Drawing.Imaging
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam

Namespace Forms
Partial Public Class JeondamTeacherPoolForm
    Inherits EduXtraForm

    ' COL_GRADE1은 상수라 부분클래스 간 자동 재사용이 안 되므로 여기에 한 번 더.

    ' ── 207 슬롯별 줄수 ─ 가변 20슬롯, 합 줄이 슬롯 안에 포함 ─

    '학년도
    '<<변경>> 저장 목적지=비추는 화면.  화면("안N") / 서버("서버").
    '<<추가>> 마지막 저장본의 지문. 화면이 이 지문과 같으면 "사실 아직 저장 안 한 판"
    ' (서버 불러온 순간에는 비고, 유저가 무엇을 고치면 달라진다 — "서버에 저장했냐"가 아니라 "고친 게 있냐"를 묻는 지문)
    '<<추가>> 원래 색을 한 번 담아 두고, 마우스 위에 오면 한 톤 밝아지고, 떠나면 돌려준다.

    ''' <summary>
    ''' Both slots are read before either is written, so each save gets the other slot's rows as
    ''' they were before the swap. If either read fails, that semester is skipped, so a semester is
    ''' never written with only one side of the swap.
    ''' </summary>
    Private Sub SwapSlotPlans(slotR As String, slotT As String, nameR As String, nameT As String)
        If Not Services.EduApiClient.UseServerApi() Then Return
        Dim 만든이 = MakerId()
        Dim 지금 As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
        For Each 학기 As String In {"1학기", "2학기"}
            Dim rowsA = Services.EduApiClient.TukPlanLoad(sido, schoolFull, tyear, 학기, slotR)
            Dim rowsB = Services.EduApiClient.TukPlanLoad(sido, schoolFull, tyear, 학기, slotT)
            If rowsA Is Nothing OrElse rowsB Is Nothing Then Continue For   ' 읽기 실패 → 안전하게 그 학기는 건너뜀
            Services.EduApiClient.TukPlanSave(sido, schoolFull, tyear, 학기, slotT, nameR, 만든이, 지금, rowsA)
            Services.EduApiClient.TukPlanSave(sido, schoolFull, tyear, 학기, slotR, nameT, 만든이, 지금, rowsB)
        Next
    End Sub

    Private Sub btnLoad_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoad.MouseEnter
        ' This lightens the stored original color rather than the current one, so repeated hovers
        ' do not keep brightening the button.
        btnLoad.BackColor = ControlPaint.Light(_btnLoadOrigColor, 0.15F)
    End Sub

    Private Sub btnLoad_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoad.MouseLeave
        btnLoad.BackColor = _btnLoadOrigColor
    End Sub

    Private Sub btnSave_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.MouseEnter
        btnSave.BackColor = ControlPaint.Light(_btnSaveOrigColor, 0.15F)
    End Sub

    Private Sub btnSave_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.MouseLeave
        btnSave.BackColor = _btnSaveOrigColor
    End Sub

    Private Sub JeondamTeacherPoolForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        '<<변경>> 초기화 때는 보이는 자리와 색만 고정한다.
        PositionRightControls()
        '<<위치>> 화면 키면 바로 표 모양 이쁘게(넓힐 거면 먼저 넓혀 화면을 채운 뒤 정돈한다).
        Try : 표에맞춰넓히기() : Catch : End Try
        Try : ShowSaveAudit() : Catch : End Try
        If Not 편집권한있나() Then
            보기만모드()
            Try
                EduMsg.Show(Me, "이 화면은 학교 전체 전담·비교과 배정을 정하는 곳이라 전담 선생님 본인과 교무·연구 담당 선생님만 고칠 수 있습니다." & vbCrLf &
                "지금은 보기만 됩니다. 담당 선생님이시면 시작 화면 [등록](사용자 등록)에서 「교무·연구 담당」에 체크해 주세요.",
                "전담/비교과 시간배당", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch
            End Try
        End If
        If Environment.GetEnvironmentVariable("EASYEDU_207BGEDIT") = "1" Then
            Dim tBg As New Timer() With {.Interval = 9000}
            AddHandler tBg.Tick,
                Sub()
                    Try : 학기토글() : Catch : End Try
                End Sub
            ' This toggles the semester every 9 seconds for as long as the form is open.
            tBg.Start()
            AddHandler Me.FormClosed, Sub() tBg.Dispose()
        End If
        If Environment.GetEnvironmentVariable("EASYEDU_207CHECK") = "1" Then
            Try : Run담당학년경고검증() : Catch : End Try
            ' Check mode closes the form right after logging and never reaches the modes below.
            Try : Me.Close() : Catch : End Try
        End If
        Dim planEnv = Environment.GetEnvironmentVariable("EASYEDU_207PLAN")
        If Not String.IsNullOrEmpty(planEnv) Then
            ' Val turns non-numeric text into 0, so any such value runs plans 1 to 3.
            Try : Run안적용검증(CInt(Val(planEnv))) : Catch ex As Exception : 줄로그("검증오류 " & ex.Message) : End Try
            Try : Me.Close() : Catch : End Try
        End If
        '<<추가>> EASYEDU_207ROOM=1 → 5초마다 전시간배당. GUI 체인 테스트용.
        If Environment.GetEnvironmentVariable("EASYEDU_207ROOM") = "1" Then
            Dim tRoom As New Timer() With {.Interval = 5000}
            AddHandler tRoom.Tick,
                Sub()
                    Try : 전시간배당(False) : Catch : End Try
                End Sub
            tRoom.Start()
            AddHandler Me.FormClosed, Sub() tRoom.Dispose()
        End If
        '<<추가>> EASYEDU_207POPUP=1 → 5초마다 AI 시간표짜기 실행.
        If Environment.GetEnvironmentVariable("EASYEDU_207POPUP") = "1" Then
            Dim tPop As New Timer() With {.Interval = 5000}
            AddHandler tPop.Tick,
                Sub()
                    Try : MakeClassTeacherOpenAI() : Catch : End Try
                End Sub
            tPop.Start()
            AddHandler Me.FormClosed, Sub() tPop.Dispose()
        End If
        Dim aipickcap As String = Environment.GetEnvironmentVariable("EASYEDU_AIPICKCAP")
        If aipickcap = "1" OrElse aipickcap = "2" OrElse aipickcap = "3" OrElse aipickcap = "4" Then
            Dim grab = Function(f As Form) As Bitmap
                           ' Math.Max keeps the bitmap at least 1×1, because Bitmap rejects a zero
                           ' width or height.
                           Dim bmp As New Bitmap(Math.Max(1, f.Width), Math.Max(1, f.Height))
                           Using g = Graphics.FromImage(bmp)
                               Dim hdc = g.GetHdc()
                               ' Flag 2 (PW_RENDERFULLCONTENT) asks PrintWindow to render content
                               ' that plain capture can miss.
                               PrintWindow(f.Handle, hdc, 2)
                               g.ReleaseHdc(hdc)
                           End Using
                           Return bmp
                       End Function
            Dim save = Sub(f As Form, 파일 As String)
                           Try
                               Using bmp As Bitmap = grab(f)
                                   bmp.Save(Path.Combine(Application.StartupPath, 파일), ImageFormat.Png)
                               End Using
                           Catch ex As Exception
                               줄로그("AI창찍기 실패: " & ex.Message)
                           End Try
                       End Sub
            Dim tcap As New Timer() With {.Interval = 5000}
            AddHandler tcap.Tick,
               Sub()
                   Try
                       For Each win As Form In AiPickWindows()
                           ' Mode 4 also logs whether an AI window or some other form is active
                           ' before each capture.
                           If aipickcap = "4" Then
                               Dim focused = Form.ActiveForm
                               Dim tag = If(focused IsNot Nothing AndAlso focused.Text.StartsWith("AI"), "AI활성", "다른창활성")
                               줄로그("[" & tag & "] " & win.Name & " " & win.Text & " 크기=" & win.Width & "x" & win.Height)
                           End If
                           save(win, "aiprobe_" & win.Name & ".png")
                       Next
                   Catch
                   End Try
               End Sub
            tcap.Start()
        End If
    End Sub

    Private Sub 표에맞춰넓히기()
        Dim sv = fpTeacher.ActiveSheet : If sv Is Nothing Then Return
        Dim total As Integer = 0
        ' Only columns 0 to 81 are summed, capped at the sheet's last column. Hidden columns add
        ' nothing.
        For i As Integer = 0 To Math.Min(81, sv.ColumnCount - 1)   ' 과목1~학년까지 너비만
            If sv.GetColumnVisible(i) Then total += CInt(sv.Columns(i).Width)
        Next
        total += 60                                                ' 여유
        Dim waWin = Screen.FromControl(Me).WorkingArea
        ' For example, columns summing to 1400 plus 60 gives 1460. On a 1920-wide working area the
        ' cap is 1880, so the form becomes 1460 wide if it was narrower.
        total = Math.Min(total, waWin.Width - 40)
        ' This only ever widens the form and never shrinks it.
        If total <= Me.ClientSize.Width Then Return                ' 표가 더 좁으면 안 건드림
        Me.ClientSize = New Size(total, Me.ClientSize.Height)
        ' If widening pushed the right edge off screen, the form is shifted left but never past
        ' the working area's left edge.
        If Me.Right > waWin.Right Then Me.Left = Math.Max(waWin.Left, waWin.Right - Me.Width)
        PositionRightControls()
    End Sub

    '<<위치>> 창 제목을 저장본 학기로 맞춘다.
    Private Sub 제목학기표시()
        Try : lblTitle.Text = "전담/비교과 시간배당 (" & JeondamPlanStore.학기 & ")" : Catch : End Try
        '<<추가>> "저장" 버튼 글자도 학기마다 제 간판을 단다 — "1학기 저장"/"2학기 저장".
        Try : btnSave.Text = JeondamPlanStore.학기 & " 저장" : Catch : End Try
    End Sub

    Private Sub 줄로그(msg As String)
        ' Logging errors are swallowed, so a missing or read-only startup folder never stops the
        ' screen.
        Try : File.AppendAllText(Path.Combine(Application.StartupPath, "jeondam207rows.log"), msg & Environment.NewLine, Encoding.UTF8) : Catch : End Try
    End Sub

    '<<검증>> EASYEDU_207PLAN=N → 안 N을 적용해보고 표·줄수 검사. 0 → 1~3 세 번, PNG·로그로 남김.
    Private Sub Run안적용검증(n As Integer)
        Dim sv = fpTeacher.ActiveSheet
        If n = 0 Then
            For i As Integer = 1 To 3
                SwitchTo안(i)
                Application.DoEvents()
                줄로그("── 안" & i & " 적용 뒤 ──")
                슬롯찍기(sv)
                표검사(sv, "안" & i)
                창찍기("plan" & i & ".png")
            Next
        Else
            줄로그("── 안" & n & " 적용 전 ──")
            슬롯찍기(sv)
            SwitchTo안(n)
            줄로그("── 안" & n & " 적용 뒤 ──")
            슬롯찍기(sv)
            표검사(sv, "안" & n)
        End If
    End Sub

    Private Sub 창찍기(파일 As String)
        Try
            Application.DoEvents()
            Using bmp As New Bitmap(Math.Max(1, Me.Width), Math.Max(1, Me.Height))
                Using g = Graphics.FromImage(bmp)
                    Dim hdc = g.GetHdc()
                    PrintWindow(Me.Handle, hdc, 2)
                    g.ReleaseHdc(hdc)
                End Using
                bmp.Save(Path.Combine(Application.StartupPath, 파일), ImageFormat.Png)
            End Using
        Catch ex As Exception : 줄로그("창찍기 실패: " & ex.Message) : End Try
    End Sub

    '<<검증>> 표가 어긋났는지 본다: 합 줄은 1줄뿐인지 / 슬롯마다 보이는 줄수가 기록한 줄수와 같은지.
    Private Sub 표검사(s As FarPoint.Win.Spread.SheetView, 이름 As String)
        Dim 경고 As New List(Of String)()
        '합 줄 수
        Dim 합줄들 As New List(Of Integer)()
        For r As Integer = 2 To s.RowCount - 1
            Try
                If s.GetRowVisible(r) AndAlso If(s.Cells(r, 0).Value, "").ToString().StartsWith("학급별") Then 합줄들.Add(r)
            Catch
            End Try
        Next
        ' Exactly one visible row starting with "학급별" is expected across the sheet from row 2 on.
        If 합줄들.Count <> 1 Then 경고.Add("합 줄이 " & 합줄들.Count & "개(" & String.Join(",", 합줄들) & ")")
        '슬롯n 보이는 줄수
        For k As Integer = 1 To SLOT_COUNT
            Dim r0 As Integer = 슬롯첫행(k)
            Dim 보임 As Integer = 0
            For j As Integer = 0 To 3
                Dim rr As Integer = r0 + j
                ' A slot covers at most 4 rows from its first row. The total row is not counted,
                ' so visible non-total rows must equal the recorded row count.
                If rr < s.RowCount AndAlso s.GetRowVisible(rr) AndAlso Not If(s.Cells(rr, 0).Value, "").ToString().StartsWith("학급별") Then 보임 += 1
            Next
            If 보임 <> _슬롯줄수(k) Then 경고.Add("슬롯" & k & " 줄수=" & _슬롯줄수(k) & " 인데 보이는 줄=" & 보임)
        Next
        If 경고.Count = 0 Then
            줄로그("  [검사] " & 이름 & " 이상 없음")
        Else
            For Each m In 경고
                줄로그("  [탈] " & 이름 & " — " & m)
            Next
        End If
    End Sub

    Private Sub 슬롯찍기(s As FarPoint.Win.Spread.SheetView)
        For k As Integer = 1 To SLOT_COUNT
            Dim r0 As Integer = 슬롯첫행(k)
            Dim 과목들 As New List(Of String)()
            For c As Integer = 6 To 10
                Dim v As String = If(s.Cells(r0, c).Value, "").ToString().Trim()
                If v <> "" Then 과목들.Add(v)
            Next
            Dim 보임 As String = ""
            For j As Integer = 0 To 3
                Dim rr As Integer = r0 + j
                보임 &= If(s.GetRowVisible(rr), "O", "x")
            Next
            '<<위치>> 학년 체크칸(COL_GRADE1~).
            Dim 학년들 As New List(Of Integer)()
            For c As Integer = COL_GRADE1 To 18
                ' Grade columns 13 to 18 map to grades 1 to 6 (column minus COL_GRADE1 plus 1).
                If IsChecked(s, r0, c) Then 학년들.Add(c - COL_GRADE1 + 1)
            Next
            줄로그($"슬롯{k} 이름={If(s.Cells(r0, 2).Value, "").ToString()} 과목1~5=[{String.Join("/", 과목들)}] 합침=[{If(s.Cells(r0, 5).Value, "").ToString()}] 줄수={_슬롯줄수(k)} 보임={보임} 학년체크=[{String.Join(",", 학년들)}]")
        Next
    End Sub

    ' [검증 전용] 담당학년 줄임 경고가 뜨는지 본다: ① 손대기 전 경고 건수,
    '   ② 슬롯 하나의 담당학년을 시험으로 뺀 뒤 다시 센다, ③ "없음/있음"을 로그로 남긴다.
    '   저장은 하지 않고 로그만 쓴다(서버 자료 안 바뀜).  재실행: EASYEDU_207CHECK=1.
    Private Sub Run담당학년경고검증()
        Dim lines As New StringBuilder()
        Try
            lines.AppendLine("=== 207 담당학년 줄임 경고 검증 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
            Dim s = fpTeacher.ActiveSheet

            ' ① 손대기 전.
            Dim 경고0 = 담당학년빠진곳찾기()
            lines.AppendLine("① 손대기 전 경고 : " & 경고0.Count & "건 → " & If(경고0.Count = 0, "[✓] 없음(맞다)", "[?] 이미 어긋나 있다"))
            For Each m In 경고0 : lines.AppendLine("     " & m.Replace(vbCrLf, " ")) : Next

            ' ② 시험: 담당학년을 가진 첫 슬롯에서 학년 하나를 뺀다(화면상으로만).
            Dim 뺀슬롯 As String = "", 뺀학년 As Integer = 0
            For k As Integer = 1 To SLOT_COUNT
                If If(s.Cells(슬롯첫행(k), 2).Value, "").ToString().Trim() = "" Then Continue For
                For c As Integer = COL_GRADE1 To 18
                    If IsChecked(s, 슬롯첫행(k), c) Then
                        ' This unchecks the first checked grade of the first slot that has a name.
                        ' The grid is not restored afterwards, and the form closes once the check
                        ' ends.
                        s.Cells(슬롯첫행(k), c).Value = False
                        뺀슬롯 = SlotName(k - 1) : 뺀학년 = c - COL_GRADE1 + 1
                        Exit For
                    End If
                Next
                If 뺀슬롯 <> "" Then Exit For
            Next
            lines.AppendLine("② 시험으로 뺀 담당학년 : " & If(뺀슬롯 = "", "(뺄 것이 없음)", 뺀슬롯 & " " & 뺀학년 & "학년"))

            ' ③ 뺀 뒤 경고.
            Dim 경고1 = 담당학년빠진곳찾기()
            lines.AppendLine("③ 뺀 뒤 경고 : " & 경고1.Count & "건")
            For Each m In 경고1 : lines.AppendLine("     " & m.Replace(vbCrLf, " ")) : Next
            Dim 잡힘 As Boolean = False
            For Each m In 경고1
                ' A warning counts as a catch only if its text holds both the slot name and "N학년".
                If m.Contains(뺀슬롯) AndAlso m.Contains(뺀학년 & "학년") Then
                    잡힘 = True
                End If
            Next
            lines.AppendLine("   → " & If(뺀슬롯 = "", "[-] 건너뜀", If(잡힘, "[✓] PASS — 뺀 학년이 경고에 잡혔다", "[?] 안 잡힘 — 그 자리 시간표에 그 학년 수업이 없으면 맞는 결과다")))
            lines.AppendLine()
            lines.AppendLine("🔴이 검증은 그리드만 건드렸고 저장하지 않았다 — 서버 자료는 그대로다.")

        Catch ex As Exception
            lines.AppendLine("오류: " & ex.Message)
        End Try
        Try : File.WriteAllText(Path.Combine(Application.StartupPath, "gradewarn.log"), lines.ToString(), Encoding.UTF8) : Catch : End Try
    End Sub

    Private Sub PositionRightControls()
        Try
            If headerPanel IsNot Nothing AndAlso btnLoad IsNot Nothing Then btnLoad.Location = New Point(headerPanel.ClientSize.Width - btnLoad.Width - 24, 24)
            '[추가] 1학기/2학기 버튼은 제목 라벨 바로 오른쪽에 띄운다.
            If btn학기(1) IsNot Nothing AndAlso lblTitle IsNot Nothing Then
                ' The buttons start past whichever is further right, the title or the year box.
                ' Each button is 56 wide at a 58 step, which leaves a 2-pixel gap.
                Dim x As Integer = lblTitle.Right + 28
                If cboYear207 IsNot Nothing Then x = Math.Max(x, cboYear207.Right + 16)
                For i As Integer = 1 To 2
                    If btn학기(i) IsNot Nothing Then btn학기(i).SetBounds(x, 20, 56, 30) : x += 58
                Next
                '<<변경>> 학기 간판과 함께 '다른 학기는 다름' 배지도 제자리.
                학기다름배지갱신()
            End If
        Catch : End Try
    End Sub

    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        LoadTeachers()
    End Sub

    Private Sub btnRoster_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRoster.Click
        Try
            Using f As New SchoolClassForm() : f.ShowDialog(Me) : End Using
        Catch ex As Exception
            EduMsg.Show("명부 화면 열기 오류: " & ex.Message, "전담/비교과 시간배당", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        ' This runs even when the roster form failed to open, so the list is always reread.
        LoadTeachers()          '[명부 화면 끄면 최신화] — 내려간 교사 반영
    End Sub

    Private Sub btnWeeklyAlloc_Click(sender As Object, e As EventArgs) Handles btnWeeklyAlloc.Click
        '[전담주당 수업시수 배당] : 창관리.하나만열기(타입, 생성함수, 주).
        Try : 창관리.하나만열기(GetType(JeondamWeeklyAllocForm), Function() New JeondamWeeklyAllocForm(), Me)
        Catch ex As Exception : EduMsg.Show("전담주당 수업시수 배당 화면 열기 오류: " & ex.Message, "전담/비교과 시간배당", MessageBoxButtons.OK, MessageBoxIcon.Exclamation) : End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        ' <<권한>> 전담교사 정보 저장 — 전담 본인 또는 교무/연구만. 누르면 바로 비밀번호 확인 창이 뜹니다.
        Try
            Dim 지금사람 = Services.ShareGuard.MyClassId()
            If 지금사람 = "" Then
                EduMsg.Show("로그인 신분을 확인할 수 없어 저장할 수 없습니다.", "전담/비교과 시간배당", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            ' The role check comes before the password prompt, so users without the role never see
            ' the password dialog. Both checks happen before any warning or write.
            If Not Services.ShareGuard.전담본인또는교무연구("전담 배정 저장") Then Return
            If Not Services.ShareGuard.VerifyMyPassword("전담 배정 저장") Then Return
        Catch ex As Exception
            EduMsg.Show("권한을 확인할 수 없어 저장할 수 없습니다: " & ex.Message, "전담/비교과 시간배당", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End Try
        '<<권한>> 담당학년을 줄이는 저장이면 영향 알리고 확인 — 보고 나서 저장.
        If Not 담당학년줄임알리기() Then Return
        '<<변경>> 저장이 고친 배당이 이미 짠 시간표에 얼마나 번지는지 미리 알린다. 안 비키면 저장 멈춤.
        If Not 시간표영향알리기() Then Return
        ' SaveTeachersCore가 읽어 갈 그리드를 먼저 정본 안에 옮긴다 — 방금 보던 배정이 정본으로 저장된다.
        Try
            ' SaveTeachersCore reads from the plan store, so the grid is copied into the current
            ' plan first. That plan then becomes the main one, so the plan on screen is what gets
            ' saved.
            JeondamPlanStore.Save안(_sel안, SnapshotFromGrid())
            JeondamPlanStore.Set정본안(_sel안) : UpdateSelAnLook()   '(1~3: 배정선택 T자색 갱신)
        Catch ex As Exception
            EduMsg.Show("배정안을 로컬에 담지 못해 저장하지 않았습니다: " & ex.Message, "전담/비교과 시간배당", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End Try
        Dim 결과 = SaveTeachersCore()
        lblStatus.Text = 결과
        '<<변경>> "방금 눌러서 서버에 들어갔다"는 사실로 판을 여닫는다. 방금 것이 정본이 됐고 화면은 그것을 비춘다.
        If 결과.StartsWith("저장 완료") Then
            배당시수를208로()
            '<<변경>> 유저가 담당학년 줄였던 비교과/보결 묶음도 저장하고, 비워서 다음 저장에 다시 보내지 않게 한다.
            If _비교과고침.Count > 0 Then
                비교과묶음저장(New HashSet(Of Integer)(_비교과고침))
                _비교과고침.Clear()
            End If
            ' The fingerprint is taken after a successful save, so any later edit makes the screen
            ' differ from it.
            _저장본지문 = 스냅지문() : _보는것 = "서버" : UpdateSelAnLook()
            '<<변경>> 다른 학기를 같이 고칠 사람에게는 그 학기에 똑같이 담을지 건넨다.
            다른학기도저장물음()
            '<<추가>> 지문 변경 후 배지 즉시 갱신.
            학기다름배지갱신()
            '<<추가>> 학년 줄임으로 담당학년 밖에 밀려난 비교과/감독/보결 칸 안내.
            기본시간표어긋남안내()
        End If
        ' The audit record is written whether or not the save succeeded.
        RecordSaveAudit()
        If 결과.StartsWith("저장 완료") Then
            EduMsg.Show("전담교사 정보가 저장되었습니다. (안" & _sel안 & " = 정본)", "전담/비교과 시간배당", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf 결과 <> "" Then
            ' On failure the plan is already in the local store from the step above, so it comes
            ' back on restart.
            EduMsg.Show(결과 & vbCrLf & "(배정안" & _sel안 & "은 로컬에 저장됨 — 재실행 시 복원)", "전담/비교과 시간배당", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    '<<변경>> 이미 짠 전담 시간표가 지금 저장하려는 배당을 얼마나 벗어나는지 알린다.
    ' 저장한 뒤 기본시간표 작성에서 다시 맞추면 어긋난 칸만 고친다는 길도 함께 건넨다.
    Private Function 시간표영향알리기() As Boolean
        Try
            If Not Services.EduApiClient.UseServerApi() Then Return True
            Dim 학기 As String = JeondamPlanStore.학기
            Dim nieun = JeondamAllocSync.반목록읽기(sido, schoolFull)
            Dim markPass As New List(Of String)
            Dim total As Integer = 0
            For Each t In SnapshotFromGrid()
                Dim rows = Services.EduApiClient.TukPlanLoad(sido, schoolFull, tyear, 학기, t.Slot)
                If rows Is Nothing OrElse rows.Count = 0 Then Continue For
                Dim groupCnt As New Dictionary(Of String, Integer)(StringComparer.Ordinal)
                Dim missing As Integer = 0
                For Each row In rows
                    Dim sub_name As String = If(row.ContainsKey("subject"), (row("subject") & "").Trim(), "")
                    Dim gr As Integer = 0, cl As Integer = 0
                    Integer.TryParse(If(row.ContainsKey("grade"), row("grade"), ""), gr)
                    Integer.TryParse(If(row.ContainsKey("cls"), row("cls"), ""), cl)
                    Dim base As Integer = 배당시수(t, sub_name, gr, cl, nieun)
                    ' A zero or missing allotment puts every row of that group outside the new
                    ' assignment.
                    If base <= 0 Then missing += 1 : Continue For
                    Dim gk As String = sub_name & "|" & gr & "|" & cl
                    groupCnt(gk) = (If(groupCnt.ContainsKey(gk), groupCnt(gk), 0)) + 1
                    ' Rows are counted per subject|grade|class. Any row past the new allotment
                    ' counts as outside it. For example, an allotment of 2 with 3 rows for the
                    ' same group gives 1 row outside.
                    If groupCnt(gk) > base Then missing += 1
                Next
                If missing > 0 Then
                    markPass.Add("· " & JeondamGridStyle.표시아이디(t.Name) & "(" & t.Slot & ") " & 학기 & ": 시간표 " & rows.Count & "칸 중 " & missing & "칸이 새 배당을 벗어남")
                    total += missing
                End If
            Next
            If total = 0 Then Return True
            Dim r = EduMsg.Show("이 배당으로 저장하면 이미 짠 전담 시간표가 어긋납니다." & vbCrLf &
                        String.Join(vbCrLf, markPass) & vbCrLf & vbCrLf &
                        "저장한 뒤 [전담 기본시간표 작성]에서 [배당에 맞춰 다시 맞추기]를 누르면 어긋난 칸만 고칩니다. 저장할까요?",
                        "배당이 바뀝니다", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            Return r = System.Windows.Forms.DialogResult.Yes
        Catch
            ' Any error here, like running without the server API, lets the save go ahead with no
            ' timetable warning.
            Return True
        End Try
    End Function

End Class
End Namespace
