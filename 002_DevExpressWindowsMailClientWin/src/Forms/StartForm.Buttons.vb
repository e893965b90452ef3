' Holds the StartForm button handlers. Registration first copies the current year, region, school,
' grade, class and teacher from AppSettings into Module_App and opens form_user modally.
' Afterwards it saves the school back to the database and reloads settings from the dat file. It
' then clears password state if the school changed, pulls the roster from the server, rebuilds and
' reselects the class combo and may open SchoolClassForm. The password button opens Form_PassFrm2
' for the selected class and always invalidates the cached password state afterwards. The update
' and connection buttons wrap service calls so that errors appear as messages.
Imports System.ComponentModel
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
    Partial Public Class StartForm
        Inherits EduXtraForm

        ' 🔐 PC 단위 비번 확인

        ' 🔐 이지에듀비번 존재여부 캐시 (학반 ID별)

        Private Sub btnRegister_Click(sender As Object, e As EventArgs) Handles btnRegister.Click
            시험로그("btnRegister_Click 진입")
            ' Only the dialog is guarded here, so every refresh step below still runs when the
            ' registration screen fails to open.
            Try
                ' ⭐ 다른 폼을 열기 전, 필요한 값을 모듈 변수에 복사
                Module_App.적용년도 = AppSettings.gYear
                ' The steps after the dialog read 학교명 and 시도명 back from Module_App, so whatever
                ' form_user leaves there is what gets saved to the database.
                Module_App.시도명 = AppSettings.gCity
                Module_App.학교명 = 학교약칭()
                Module_App.현재학년 = AppSettings.gHaknyun.ToString()
                Module_App.현재반 = AppSettings.gBan.ToString()
                Module_App.현재이름 = AppSettings.gTeacher          ' 2026-04-10 13:03 login username 요청

                Dim frm As New form_user()
                If isDarkMode Then EasyEduDesign.ApplyDarkToDialog(frm)   ' ★★★ 코드로 열면 panel → dark

                ' ═══════════════════════════════════════════════════════════════
                ' 🧪 자동 테스트 모드
                ' 환경변수 EASYEDU_TEST_REGISTER=1 일 때만 동작 → 사람의 일반 등록엔 영향 0.
                ' 등록 폼을 잠깐 열었다가 저절로 닫는다.
                If System.Environment.GetEnvironmentVariable("EASYEDU_TEST_REGISTER") = "1" Then
                    ' Tick is raised on the UI message loop, which ShowDialog keeps running, so
                    ' the timer can close the modal form. Stopping inside the handler makes it
                    ' fire once, after 2.5 seconds.
                    Dim autoCloseTimer As New Timer With {
                        .Interval = 2500
                    }
                    AddHandler autoCloseTimer.Tick, Sub()
                                                        autoCloseTimer.Stop()
                                                        Try
                                                            ' Errors are swallowed in case the form is already
                                                            ' closed or disposed when the timer fires.
                                                            frm.Close()
                                                        Catch
                                                        End Try
                                                    End Sub
                    autoCloseTimer.Start()
                End If
                ' ═══════════════════════════════════════════════════════════════

                시험로그("form_user ShowDialog 직전")
                ' 🔍 등록 화면이 열리는 이 순간을 기준으로 잡는다 — 방금 등록의 반을 되짚는 기준
                등록창연시각 = DateTime.Now
                ' 🔍 등록 화면이 열리는 지금의 학교 — 닫은 뒤 학교가 바뀌었으면 캐시를 비운다.
                등록창열기전학교 = (AppSettings.gCity & "|" & AppSettings.gSchool).Trim()
                ' Blocks until the registration form closes; the timestamp and school key above
                ' must be captured before this call.
                frm.ShowDialog(Me)
                시험로그("form_user 닫힘")
            Catch ex As Exception
                시험로그("등록 화면 예외: " & ex.Message)
                EduMsg.Show("등록 화면 오류: " & ex.Message, "알림",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            Try
                Dim sc = SafeStr(Module_App.학교명)
                Dim sd = SafeStr(Module_App.시도명)
                ' An empty abbreviation leaves the saved settings untouched. The region is written
                ' only together with a school.
                If sc <> "" Then
                    ' A name without "학교" is treated as an elementary school abbreviation: "한빛"
                    ' becomes "한빛초등학교", while "한빛중학교" is stored unchanged.
                    Dim schoolName = If(sc.Contains("학교"), sc, sc & "초등학교")
                    EasyEduDb.SetSetting("학교명", schoolName)
                    EasyEduDb.SetSetting("학교약칭", sc)
                    If sd <> "" Then EasyEduDb.SetSetting("시도", sd)
                End If
            Catch
            End Try

            ' Reloads AppSettings so that gCity and gSchool reflect what the dialog changed before
            ' the label and comparisons below use them.
            AppSettings.LoadFromDatFile(AppSettings.GetBasePath())
            lblSchool.Text = AppSettings.gSchool & "  [" & AppSettings.gCity & "]"

            Try
                Dim 지금학교 = (AppSettings.gCity & "|" & AppSettings.gSchool).Trim()
                ' A different city|school key means saved password verification and the per-class
                ' existence cache belong to another school, so both are reset.
                If 등록창열기전학교 <> "" AndAlso 지금학교 <> 등록창열기전학교 Then
                    passVerified = False
                    passExistsCache.Clear()
                End If
            Catch
            End Try

            Try
                Dim 현재학교 = (AppSettings.gCity & "|" & AppSettings.gSchool).Trim()
                Dim 기동기화학교 = ReadReg("명부동기화학교")
                ' "|" is the key when both city and school are empty, and it never counts as a
                ' change. For example, "서울|A" against a stored "서울|B" sets 학교바뀜, and the pull then
                ' refetches and cleans up.
                Dim 학교바뀜 = (현재학교 <> "|" AndAlso 현재학교 <> 기동기화학교)
                Dim pullMsg = RosterLocalSync.PullFromServer(학교바뀜, 학교바뀜)
                ' Success is judged only by the absence of two specific failure messages in the
                ' pull result.
                Dim 서버연결됨 = Not (If(pullMsg, "")).Contains("서버에 연결하지 못해 명부를 가져오지 못했습니다") AndAlso Not (If(pullMsg, "")).Contains("이 PC의 학반 목록을 읽지 못했습니다")
                ' The registry key advances only after a connected pull, so a failed pull is
                ' retried as a school change the next time.
                If 학교바뀜 AndAlso 서버연결됨 Then WriteReg("명부동기화학교", 현재학교)
                Try
                    Dim logDir As String = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "tmp")
                    System.IO.Directory.CreateDirectory(logDir)
                    Dim modeTxt = If(학교바뀜, "  [학교바뀜→재조회+정리]", "  [미리보기]")
                    ' The log is overwritten on every registration and written as UTF-8 with a
                    ' byte order mark.
                    System.IO.File.WriteAllText(System.IO.Path.Combine(logDir, "rostersync_register.log"),
                        DateTime.Now.ToString("HH:mm:ss") & modeTxt & vbCrLf & pullMsg,
                        New UTF8Encoding(True))
                Catch
                End Try
            Catch
            End Try

            ' The combo is rebuilt from the freshly pulled roster before either selection pass
            ' below looks up items in it.
            LoadHakbanCombo()

            ' 🔍 방금 등록에서 고른 반으로 예약 칸을 되짚는다 (등록 화면을 연 뒤에 갱신된 값).
            Try
                Dim recent = EasyEduDb.Get최근등록학반()
                Dim at As DateTime
                ' A registration counts only if its timestamp is no earlier than two seconds
                ' before the dialog opened. If the dialog opened at 10:00:05, 10:00:04 is accepted
                ' and 10:00:02 is ignored.
                If recent.Item1 <> "" AndAlso _
                   DateTime.TryParse(recent.Item2, at) AndAlso _
                   at >= 등록창연시각.AddSeconds(-2) Then
                    Dim ri = cmbHakban.Items.IndexOf(recent.Item1)
                    If ri >= 0 AndAlso ri <> cmbHakban.SelectedIndex Then cmbHakban.SelectedIndex = ri
                End If
            Catch
            End Try

            ' This second pass runs after the recent-registration pass and overrides its selection
            ' whenever it finds a match.
            Try
                Dim hb = -1
                Dim sv = SafeStr(Module_App.학반아이디)
                If sv <> "" Then hb = cmbHakban.Items.IndexOf(sv)
                If hb < 0 Then
                    Dim gr = 0, bn = 0
                    Dim sg = SafeStr(Module_App.현재학년), sb = SafeStr(Module_App.현재반)
                    ' The grade-class fallback builds the item text "grade-class", e.g. "3-2",
                    ' only when both parse as numbers of at least 1.
                    If Integer.TryParse(sg, gr) AndAlso Integer.TryParse(sb, bn) AndAlso gr >= 1 AndAlso bn >= 1 Then
                        hb = cmbHakban.Items.IndexOf(sg & "-" & sb)
                    End If
                End If
                If hb >= 0 Then cmbHakban.SelectedIndex = hb
            Catch
            End Try

            UpdateTeacherLabel(현재학반교사명())

            WriteIdentityRegistry()

            ' 폼이 다시 포커스 받을 때 ComboBox가 ActiveControl로 잡히는 것 방지
            Me.ActiveControl = Nothing

            ' 정본 학생명부 확인 — 전담/비교과가 아직 등록되지 않았으면 편성 안내
            Try
                ' An empty message means nothing is missing; otherwise the arrangement form opens
                ' modally and the Using block disposes it.
                Dim msg = RosterGate.부족안내문()
                If msg <> "" Then
                    EduMsg.Show("전담·비교과를 아직 등록하지 않았습니다." & Environment.NewLine &
                                    "[학반/전담/비교과 편성] 화면을 엽니다.",
                                    "정본 명단 확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Using scf As New SchoolClassForm()
                        scf.ShowDialog(Me)
                    End Using
                End If
            Catch
            End Try

        End Sub

        ' ============================================================
        ' 🔐 비번 단추 (PassFrm2 표시)
        ' ============================================================
        Private Sub btnPass_Click(sender As Object, e As EventArgs) Handles btnPass.Click
            ' Without a selected class there is no target for the password screen, so nothing
            ' happens.
            Dim hb As String = 현재학반ID()
            If hb = "" Then Return

            Try
                웹전역주입()
                Module_App.학반아이디 = hb

                ' The group name uses only the first character of the class ID, so "3-2" gives
                ' "3학년".
                Module_App.이지에듀그룹명 = hb.Substring(0, 1) & "학년"
                Module_App.이지에듀비번존재여부 = False
                Module_App.비번변경출발 = "user"

                Dim frm As New Form_PassFrm2()
                ' 관리자 권한 대상이 아니면 관리자메뉴 패널 숨김
                If Not 관리자메뉴대상() Then
                    frm.Panel_Low.Visible = False
                    ' The form is shortened by the hidden panel's height so that no empty gap
                    ' remains where the admin menu was.
                    frm.Height -= frm.Panel_Low.Height
                End If

                If isDarkMode Then EasyEduDesign.ApplyDarkToDialog(frm)   ' ★★★ 코드로 열면 panel → dark
                frm.ShowDialog(Me)
                frm.Dispose()
            Catch ex As Exception
                EduMsg.Show("비번설정 화면 오류: " & ex.Message, "알림",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            ' 비번 변경 후 캐시 무효화
            passVerified = False
            ' Runs whether the dialog succeeded or threw, so the next action rechecks the password
            ' against current data.
            InvalidatePassCache()
            UpdatePassUI()
        End Sub

        ' ============================================================
        ' Nothing 안전 문자열
        ' ============================================================

        Private Function SafeStr(o As Object) As String
            ' Returns the trimmed text, or "" for Nothing, so callers can compare with "" without
            ' null checks.
            If o Is Nothing Then Return ""
            Return o.ToString().Trim()
        End Function

        Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
            Try
                ' A left click goes through Click, and a right click is handled in MouseDown
                ' below; both call the same forced update.
                UpdateService.ForceUpdate()
            Catch ex As Exception
                EduMsg.Show("업데이트 확인 오류: " & ex.Message, "알림",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

        ' 🌐 인터넷 연결 확인
        Private Sub btnDbTest_Click(sender As Object, e As EventArgs) Handles btnDbTest.Click
            Dim msg As String
            Try
                ' Any exception is replaced by a fixed retry message, so a result dialog is always
                ' shown.
                msg = EduApiClient.DiagnoseConnection()
            Catch ex As Exception
                msg = "확인하지 못했습니다 — 잠시 뒤 다시 해 주세요."
            End Try
            EduMsg.Show(Me, msg, "인터넷 연결 확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        Private Sub btnUpdate_MouseDown(sender As Object, e As MouseEventArgs) Handles btnUpdate.MouseDown
            ' 우클릭 = 강제 업데이트
            If e.Button = MouseButtons.Right Then
                Try
                    UpdateService.ForceUpdate()
                Catch ex As Exception
                    EduMsg.Show("강제 업데이트 오류: " & ex.Message, "알림",
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            End If
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' Disposes the designer's component container only on explicit disposal, then lets the
            ' base form release its own resources.
            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub


    End Class
End Namespace
