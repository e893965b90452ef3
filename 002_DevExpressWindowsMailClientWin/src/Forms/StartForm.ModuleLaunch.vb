Namespace Forms
Partial Public Class StartForm
    Inherits EduXtraForm

    ' ── 나머지 네모칸(모듈) — 클릭하면 해당 프로그램 실행 ──
    Private Sub LaunchModule(key As String)
        ' 학반을 고르지 않았으면 학반을 먼저 고르게 한다.
        If 현재학반ID() = "" Then
            Utils.EduMsg.Show("학년·반을 먼저 고르세요.", "학반 선택", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Try
                cmbHakban.Focus()
                cmbHakban.DroppedDown = True
            Catch
            End Try
            Return
        End If

        ' 교직원 선택 시 교육과정 실행 차단
        If Array.IndexOf(교직원차단모듈, key) >= 0 AndAlso 현재구분() = "교직원" Then
            Utils.EduMsg.Show("교직원 아이디 '" & 현재학반ID() & "'는 교육과정을 사용할 수 없습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' 로그인 검사 — 통과한 로그인만 입장
        Dim pmsg As String = 정본검사(TryCast(cmbHakban.SelectedItem, String))
        If pmsg <> "" Then
            Utils.EduMsg.Show(pmsg, "로그인", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' ── 학반 비번이 있는 학반이면, 비번칸을 열어 확인한다(1회) ──
        '    비번이 확인된 뒤에 그 모듈이 실행된다.
        If Not EnsurePassVerified() Then Return

        Select Case key
            Case "curri"
                ' 교육과정 실행 — 발판 정보를 레지스트리에 적는다.
                WriteReg("교육과정시작점", "이지에듀스타트")
                WriteReg("주간학습시작점", "")
                ' 시작모듈이 전담/비교과면 해당 형태로 바로 연다
                Dim curriArg As String = AppSettings.gHaknyun & " " & AppSettings.gBan & " home"
                Dim gub2027 As String = 현재구분()
                If gub2027 = "전담" Then curriArg &= " curri전담"
                If gub2027 = "비교과" Then curriArg &= " curri비교과"
                If LaunchExe(Application.ExecutablePath, curriArg) Then Me.Close()
            Case "weekly"
                ' 주간학습 실행 — 시작점을 교육과정으로 적고 주간학습 진입점으로 연다.
                WriteReg("주간학습시작점", "이지에듀교육과정")
                LaunchExe(Application.ExecutablePath, AppSettings.gHaknyun & " " & AppSettings.gBan & " " & 주간형태진입점())
            Case "eval"
                ' 수행평가 — 준비 중이면 막아 둔다.
                If Services.PreviewGate.준비중("교육평가") Then Return
                If 현재구분() <> "담임" Then
                    Utils.EduMsg.Show("수행평가는 담임 학반에서 씁니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                WriteReg("수행성적출발점", "이지에듀스타트")
                WriteReg("수행성적학년", AppSettings.gHaknyun.ToString())
                WriteReg("수행성적반", If(AppSettings.gBanName <> "", AppSettings.gBanName, AppSettings.gBan & "반"))
                WriteReg("수행성적학기", AppSettings.gHakki)
                WriteReg("수행성적교사", AppSettings.gTeacher)
                WriteReg("수행성적연도", AppSettings.gYear)

                WriteIdentityRegistry()

                ' 새것(Suhaeng2027.exe)을 찾되, 아직 없으면 옛것(su20XXexe.exe)으로 연다.
                Dim su2027exe As String = ""
                For Each c In {
                    IO.Path.Combine(BasePath, "Suhaeng2027.exe"),
                    IO.Path.Combine(BasePath, "수행성적2027", "Suhaeng2027.exe"),
                    "C:\Easyedu_New\수행성적2027\bin\Debug\Suhaeng2027.exe"}
                    If IO.File.Exists(c) Then su2027exe = c : Exit For
                Next
                If su2027exe <> "" Then LaunchExe(su2027exe, "") Else LaunchExe(IO.Path.Combine(BasePath, "su" & CurrentYear & "exe.exe"), "")
            Case "plan"
                ' 이지에듀투게더 → EasyeduTogether_exe.exe
                LaunchExe(투게더exe경로("EasyeduTogether_exe.exe"), AppSettings.gCity & " " & 학교약칭() & " " & 학반아이디() & " 본체 !")
            Case "tuk"
                ' 오늘 수업 — 준비 중이면 막아 둔다.
                If Services.PreviewGate.준비중("오늘 수업") Then Return
                ' 오늘 수업은 '우리반 시간표'를 보여 주므로 담임 전용이다.
                If 현재구분() <> "담임" Then
                    Utils.EduMsg.Show("오늘 수업은 담임 학반의 시간표로 보여 줍니다." & vbCrLf &
                                      "전담 선생님은 [주간학습]에서 보세요.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                ' 설치된 EasyEduToday.exe가 있으면 그것을, 없으면 이 프로그램을 today로 연다.
                Dim stdayPath As String = IO.Path.Combine(BasePath, "EasyEduToday.exe")
                If IO.File.Exists(stdayPath) Then
                    LaunchExe(stdayPath, AppSettings.gHaknyun & " " & AppSettings.gBan & " today")
                Else
                    LaunchExe(Application.ExecutablePath, AppSettings.gHaknyun & " " & AppSettings.gBan & " today")
                End If
            Case "tdrive"
                ' 선생님드라이브 → EasyeduTdrive_exe.exe
                LaunchExe(IO.Path.Combine(ToPath(), "EasyeduTdrive_exe.exe"), "")
            Case "tnote"
                ' 교무수첩 — 준비 중이면 막아 둔다.
                If Services.PreviewGate.준비중("교무수첩") Then Return
                ' 인수 대신 레지스트리로 넘긴다.
                WriteReg("티노트아이디", 학반아이디())
                WriteReg("티노트출발점", "이지에듀스타트")
                WriteReg("이지에듀연도", CurrentYear)
                WriteReg("티노트교사", AppSettings.gTeacher)
                Dim existingNotePath As String = 교무수첩경로.실행파일(BasePath, CurrentYear)
                LaunchExe(existingNotePath, "")
            Case "research"
                ' 이지에듀알리미 → EasyeduResearch.exe
                WriteReg("알리미시작점", "이지에듀스타트")
                LaunchExe(IO.Path.Combine(BasePath, "EasyeduResearch.exe"), "")
            Case "banpyeon"
                ' su20XXexe.exe — 준비 중이면 막아 둔다.
                If Services.PreviewGate.준비중("교육평가") Then Return
                LaunchExe(IO.Path.Combine(BasePath, "su" & CurrentYear & "exe.exe"), "")
            Case "chat"
                ' 이지쳇 → EasyEduChat.exe
                WriteIdentityRegistry()
                LaunchExe(IO.Path.Combine(BasePath, "EasyEduChat.exe"), "ezedu")
            Case "special"
                ' 특수교육 — 같은 프로그램을 tukmain으로 연다.
                LaunchExe(Application.ExecutablePath, AppSettings.gHaknyun & " " & AppSettings.gBan & " tukmain")
            Case "usermgr"
                ' 사용자 관리 → EasyeduTogetherUserManager.exe
                LaunchExe(IO.Path.Combine(ToPath(), "EasyeduTogetherUserManager.exe"), "")
            Case "remote"
                ' 원격지원 → EasyeduTogetherRemote.exe
                LaunchExe(IO.Path.Combine(BasePath, "EasyeduTogetherRemote.exe"), "")
            Case "edumaterial"
                LaunchExe(Application.ExecutablePath, AppSettings.gHaknyun & " " & AppSettings.gBan & " edumaterial")
            Case "workmaterial"
                LaunchExe(Application.ExecutablePath, AppSettings.gHaknyun & " " & AppSettings.gBan & " workmaterial")
            Case "help"
                ShowHelp()
            Case "onboarding"
                ShowOnboarding()
            Case "tip"
                ' 이지에듀팁 — 준비 중이면 막아 둔다.
                If Services.PreviewGate.준비중("팁") Then Return
                ShowTip()
            Case "munjang"
                ' 내문장관리 — 준비 중이면 막아 둔다.
                If Services.PreviewGate.준비중("내문장관리") Then Return
                ShowMunjang()
            Case "survey"
                ShowSurvey()
        End Select
    End Sub

    ' ── 도움말 ──
    Private Sub ShowHelp()
        Dim msg = "프로그램 버전 : " & AppSettings.MyVerDate & vbCrLf & vbCrLf & "원격지원을 실행할까요?"
        If Utils.EduMsg.Show(msg, "도움말", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
            LaunchExe(IO.Path.Combine(BasePath, "EasyeduTogetherRemote.exe"), "")
        End If
    End Sub

    Private Sub ShowOnboarding()
        Dim msg = "① 학사일정 → ② 시간배당 → ③ 시간표 → ④ 진도·시수 순서로 만드시면 됩니다."
        Utils.EduMsg.Show(msg, "처음 사용 안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub ShowTip()
        ' Tip 하위 폴더를 먼저, 없으면 루트를 본다.
        Dim p As String = IO.Path.Combine(BasePath, "Tip", "EasyeduTip.exe")
        If Not IO.File.Exists(p) Then p = IO.Path.Combine(BasePath, "EasyeduTip.exe")
        If Not IO.File.Exists(p) Then
            Dim tipMsg = "이지에듀 팁은 준비 중입니다." & vbCrLf &
                            "조금만 기다려 주세요."
            Utils.EduMsg.Show(tipMsg, "이지에듀 팁", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        LaunchExe(p, "")
    End Sub

    Private Sub ShowMunjang()
        ' 학기와 설치경로를 레지스트리에 함께 적어 둔다.
        WriteReg("이지에듀학기", AppSettings.gHakki)
        WriteReg("이지에듀설치경로", Application.StartupPath)
        ' 후보 경로를 순서대로 찾아 있는 것을 실행, 없으면 준비중 안내
        Dim cands = {
            IO.Path.Combine(BasePath, "내문장관리", "MytextNew.exe"),
            IO.Path.Combine(BasePath, "MytextNew.exe"),
            IO.Path.Combine(ToPath(), "MytextNew.exe"),
            IO.Path.Combine(BasePath, "EasyeduMunjang_exe.exe"),
            IO.Path.Combine(ToPath(), "EasyeduMunjang_exe.exe"),
            IO.Path.Combine(BasePath, "Together_Munjang.exe")
        }
        For Each c In cands
            If IO.File.Exists(c) Then LaunchExe(c, "") : Return
        Next
        Utils.EduMsg.Show("내문장관리는 준비 중입니다." & vbCrLf &
                            "실행 파일 경로가 확정되면 연결됩니다.", "내문장관리", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub ShowSurvey()
        ' 설문은 이지에듀알리미(EasyeduResearch.exe)로 연다.
        Dim su2027exe As String = ""
        For Each c In {IO.Path.Combine(BasePath, "EasyeduResearch.exe"),
                       IO.Path.Combine(ToPath(), "EasyeduResearch.exe")}
            If IO.File.Exists(c) Then su2027exe = c : Exit For
        Next
        If su2027exe <> "" Then LaunchExe(su2027exe, "") : Return
        Utils.EduMsg.Show("설문은 준비 중입니다." & vbCrLf &
                            "실행 파일 경로가 확정되면 연결됩니다.", "설문", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ' 학반 비번 확인
    '  1) 이 학반에 비번이 있는지 묻는다. 확인할 수 없으면 막지 않는다.
    '  2) 비번이 있으면 접힌 사이드 패널을 펼치고 비번칸을 보인다.
    '  3) 비번이 비어 있으면 「비밀번호를 입력하세요」 안내 후 포커스.
    '  4) 입력한 비번을 확인(WebPassVerify). 틀리면 안내 후 포커스.
    '  5) 맞으면 통과를 기록하고, 저장이 체크되어 있으면 레지스트리에 저장한다.
    Private Function EnsurePassVerified() As Boolean
        Dim 학반 As String = 현재학반ID()
        If 학반 = "" Then Return True                   ' 학반 선택이 없으면 막지 않는다

        If passVerified Then Return True                   ' 이미 확인하고 통과했다
        ' 이 학반의 비번 유무 — 캐시에 기억해 둔다
        Dim 비번유무 As Integer
        If Not passExistsCache.TryGetValue(학반, 비번유무) Then
            비번유무 = WebPassExists(학반)
            If 비번유무 >= 0 Then passExistsCache(학반) = 비번유무
        End If
        If 비번유무 <= 0 Then Return True      ' 비번이 없거나 유무 확인 불가면 막지 않는다

        ' 비번 있음 => 사이드 패널을 펼치고(접힌 경우), 비번칸을 보인다
        If sideCollapsed Then SetSideCollapsed(False)
        If 비번칸표시 Then
        Else
            Try
                UpdatePassUICore(비번유무)
            Catch
            End Try
        End If
        Dim entered As String = txtPass.Text.Trim()
        If entered = "" Then
            Utils.EduMsg.Show("비밀번호를 입력하세요.", "학반 비번", MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtPass.Focus()
            Return False
        End If
        ' 입력한 비번을 확인
        If Not WebPassVerify(학반, entered) Then
            ' 잠김이면 잠김 안내, 통신 실패면 연결 안내를 보인다.
            Dim denyMsg As String = "비밀번호가 맞지 않습니다."
            Try
                If Services.EzAccountClient.LastWasLocked() Then
                    denyMsg = "비밀번호를 여러 번 틀려 10분 동안 잠겼습니다. 조금 뒤에 다시 해 주세요."
                ElseIf (Services.EzAccountClient.LastNote IsNot Nothing AndAlso
                        Services.EzAccountClient.LastNote.StartsWith("통신 실패")) Then
                    denyMsg = "비밀번호 확인 서버에 연결하지 못했습니다. 인터넷 연결을 확인하고 다시 해 주세요."
                End If
            Catch
            End Try
            Utils.EduMsg.Show(denyMsg, "학반 비번", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtPass.Focus()
            Return False
        End If
        ' 확인 통과 — 다시 묻지 않는다. 비번칸은 그대로 둔다.
        passVerified = True
        ' 저장이 체크되어 있으면 레지스트리에 저장 — 다음부터 자동으로 채운다
        If chkSavePass.Checked Then WritePassReg(PassRegKey(학반), entered)
        Return True
    End Function

    ' ── 학반 콤보 채우기 ("학년-반" 또는 아이디) ──
    Private Sub LoadHakbanCombo()
        isLoadingCombo = True
        cmbHakban.Items.Clear()
        ' 설정의 학반 — 목록이 비었거나 저장된 선택이 없을 때 쓴다
        Dim thisHakb As String = AppSettings.gHaknyun & "-" & AppSettings.gBan
        Try
            Dim dt = Data.EasyEduDb.Get학반목록()
            ' 학반목록이 비어 있으면(신규 설치·학년도 전환 첫 실행) 설정의 학반을 담임으로 저장한다.
            If dt.Rows.Count = 0 AndAlso AppSettings.gHaknyun >= 1 Then
                Try
                    Data.EasyEduDb.Save학반ById(AppSettings.gHaknyun & "-" & AppSettings.gBan,
                                                AppSettings.gHaknyun, AppSettings.gBan, AppSettings.gTeacher,
                                                "담임", False, "")
                    dt = Data.EasyEduDb.Get학반목록()
                Catch
                End Try
            End If
            ' 저장된 현재학년·현재반이 현재학반아이디와 다르면 맞춘다
            '  (현재학반아이디가 비었거나 "학년-반" 형태일 때만 — 다른 아이디는 건드리지 않는다).
            Try
                Dim csHaknyun As Integer = 0, csBan As Integer = 0
                If Integer.TryParse(Data.EasyEduDb.GetSetting("현재학년", ""), csHaknyun) AndAlso
                   Integer.TryParse(Data.EasyEduDb.GetSetting("현재반", ""), csBan) AndAlso
                   csHaknyun >= 1 AndAlso csHaknyun <= 6 AndAlso csBan >= 1 Then
                    Dim csId As String = csHaknyun & "-" & csBan
                    Dim csCur As String = Data.EasyEduDb.GetSetting("현재학반아이디", "")
                    Dim csCurHak As Integer = 0, csCurBan As Integer = 0
                    Dim csParts = csCur.Split("-"c)
                    If csCur <> csId AndAlso
                       (csCur = "" OrElse
                        (csParts.Length = 2 AndAlso Integer.TryParse(csParts(0), csCurHak) AndAlso Integer.TryParse(csParts(1), csCurBan))) Then
                        Data.EasyEduDb.SetSetting("현재학반아이디", csId)
                    End If
                End If
            Catch
            End Try
            For Each cr As DataRow In dt.Rows
                Dim gubun As String = ""
                If dt.Columns.Contains("구분") Then gubun = SafeStr(cr("구분"))
                If gubun = "" OrElse gubun = "담임" Then
                    cmbHakban.Items.Add(cr("학년").ToString() & "-" & cr("반").ToString())
                Else
                    cmbHakban.Items.Add(SafeStr(cr("아이디")))   ' 특수/비교과/전담 + 교직원 아이디
                End If
            Next
        Catch
        End Try
        If cmbHakban.Items.Count = 0 Then cmbHakban.Items.Add(thisHakb)

        ' 콤보 목록을 넘겨 백그라운드에서 기록한다.
        Try
            Dim loader As New HakbanItemLoader(Nothing)
            loader.ClassIds = New List(Of String)
            For Each it As Object In cmbHakban.Items
                loader.ClassIds.Add(it.ToString())
            Next
            Dim worker As New System.Threading.Thread(AddressOf loader.WriteRosterCheckLog)
            worker.IsBackground = True
            worker.Start()
        Catch
        End Try

        ' 저장된 현재학반아이디를 먼저, 없으면 설정의 학반, 그래도 없으면 첫 항목을 고른다.
        Dim idx As Integer = -1
        Try
            Dim savedText As String = Data.EasyEduDb.GetSetting("현재학반아이디", "")
            If savedText <> "" Then idx = cmbHakban.Items.IndexOf(savedText)
        Catch
        End Try
        If idx < 0 Then idx = cmbHakban.Items.IndexOf(thisHakb)
        If idx < 0 Then idx = 0
        cmbHakban.SelectedIndex = idx
        lastHakbanText = TryCast(cmbHakban.SelectedItem, String)

        ' 환경변수 EASYEDU_COMBODUMP=1이면 콤보 목록을 파일로 남긴다(점검용).
        If Environment.GetEnvironmentVariable("EASYEDU_COMBODUMP") = "1" Then
            Try
                Dim dump As New List(Of String)
                For Each it As Object In cmbHakban.Items
                    dump.Add(it.ToString())
                Next
                IO.File.WriteAllLines(IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "combodump.txt"), dump.ToArray())
            Catch
            End Try
        End If

        isLoadingCombo = False

        ' 선택된 학반의 로그인 검사 — 통과하지 못하면 선택을 비운다
        Try
            BeginInvoke(New UiCallback(Sub()
                                           Try
                                               Dim pmsg = 정본검사(lastHakbanText)
                                               If pmsg <> "" Then
                                                   Utils.EduMsg.Show(pmsg, "로그인", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                   isLoadingCombo = True
                                                   Try : cmbHakban.SelectedIndex = -1 : Finally : isLoadingCombo = False : End Try
                                                   lastHakbanText = ""
                                               End If
                                           Catch
                                           End Try
                                       End Sub))
        Catch
        End Try
    End Sub

    ' ── 정본검사 — 통과하면 "", 아니면 안내 문구 ──
    '   담임 "학년-반": 담임 로그인 검사
    '   전담 "전-…" 아이디: 학반목록의 교사명(없으면 아이디)으로 로그인 검사
    '   그 밖의 아이디는 막지 않는다.
    Private Function 정본검사(txt As String) As String
        Try
            If txt Is Nothing OrElse txt = "" Then Return ""
            Dim hNum As Integer = 0, bNum As Integer = 0
            Dim p = txt.Split("-"c)
            ' 담임 "학년-반" 형태
            If p.Length = 2 AndAlso Integer.TryParse(p(0), hNum) AndAlso Integer.TryParse(p(1), bNum) AndAlso hNum >= 1 AndAlso bNum >= 1 Then
                Return Services.JeondamAuth.담임로그인검사(hNum, bNum)   ' 통과 시 ""
            End If
            ' 전담 아이디
            If txt.StartsWith("전-") Then
                Dim teacherName As String = ""
                Try
                    Dim row As DataRow = Data.EasyEduDb.Get학반ById(txt)
                    If row IsNot Nothing Then teacherName = SafeStr(row("교사명"))
                Catch
                End Try
                Return Services.JeondamAuth.로그인검사(If(teacherName <> "", teacherName, txt))
            End If
        Catch
        End Try
        Return ""
    End Function

End Class
End Namespace
