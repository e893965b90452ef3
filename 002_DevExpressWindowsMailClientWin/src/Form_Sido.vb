#Region "Imports"
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Collections.Specialized
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Services
#End Region


Partial Public Class Form_Sido
    ''' <summary>
    ''' Designer setup runs here; every field initializer below has already run by the time
    ''' InitializeComponent is called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Public ExtFlag As Integer
    ''' <summary>
    ''' Set to 5 in Form_Sido_Load; Button3_Click_1 ends the whole application when it finds this at
    ''' 0 after a failed school lookup.
    ''' </summary>
    Public TRIES As Long
    ''' <summary>
    ''' Filled by 학교명검색하기 from the MainNoticeLine label for the chosen region; Button3_Click_1
    ''' searches it with InStr, and before it is filled the empty string never matches.
    ''' </summary>
    Dim 시도전체학교명 As String = ""
    '학년반 확인
    Dim 비밀번호일치 As Boolean
    Public xData As New Class_Data
    Dim 신청학교여부 As Boolean = False
    ''' <summary>
    ''' Outcome of the last SetPwAt or DeletePwAt call. Button1_Click and Button2_Click read it
    ''' after 비밀번호저장 returns, which is why Button2_Click writes Me.결과 to get past its own local 결과.
    ''' </summary>
    Dim 결과 As Boolean = False
    ''' <summary>
    ''' Cleared to 0 once the school password is accepted in Button5_Click.
    ''' </summary>
    Private Trys As Integer = 0

    ''' <summary>
    ''' These three are Shared, so any call to 사용권한확인, from this form or another, overwrites them.
    ''' They hold columns 3, 4 and 5 (item_ip, item_serial, od_id) of the last order row read, and
    ''' Button5_Click and 서버자동등록 use them as the messenger server IP, port and order id.
    ''' </summary>
    Private Shared 주문서웹아이피 As String = ""
    Private Shared 주문서웹포트 As String = ""
    Private Shared 주문서웹아이디 As String = ""
    ''' <summary>
    ''' Opened, used for one update and closed inside 서버자동등록; no other method here touches it.
    ''' </summary>
    Public Database As New Class_Database
    ''' <summary>
    ''' Records whether both ServerConnect and Connect succeeded in the last 서버자동등록 run.
    ''' </summary>
    Dim IsConnect As Boolean = False


    ''' <summary>
    ''' Runs each time a window handle is created, so the icon is applied again if WinForms
    ''' recreates the handle.
    ''' </summary>
    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        MyBase.OnHandleCreated(e)

        Try
            Me.Icon = EduAppIcon.앱아이콘(32)
        Catch
            ' 성공 시에만 아이콘 설정 (실패해도 앱 실행에 영향 없음)
        End Try
    End Sub

    Private Sub Form_Sido_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' With KeyPreview the form sees keys before the focused control, so Form_Sido_KeyDown can
        ' close on Escape even while a text box has focus.
        KeyPreview = True ' Form 키입력 사용 Esc

        ' Only a value of 0 matters elsewhere (Button3_Click_1 ends the application); 5 keeps the
        ' form open after an unregistered school lookup.
        TRIES = 5
        ' Eighteen region names. 학교명검색하기 maps seventeen of them to MainNoticeLine labels; 재외한국 has
        ' no label there, and 사용권한확인 drops the sc_type filter for it.
        With tsido
            .Items.Add("서울")
            .Items.Add("경기")
            .Items.Add("부산")
            .Items.Add("대구")
            .Items.Add("인천")
            .Items.Add("울산")
            .Items.Add("광주")
            .Items.Add("대전")
            .Items.Add("강원")
            .Items.Add("충남")
            .Items.Add("충북")
            .Items.Add("전남")
            .Items.Add("전북")
            .Items.Add("경남")
            .Items.Add("경북")
            .Items.Add("제주")
            .Items.Add("세종")
            .Items.Add("재외한국")
        End With

        ' Restores the last used region from the shared 시도명 and falls back to 경기 when none is
        ' stored.
        tsido.Text = 시도명
        If tsido.Text = "" Then
            tsido.Text = "경기"
        End If

        tschool.Text = 학교명
        ' Prefills the school password from the key region + school + 적용년도 + "학교등록번호", the same
        ' key Button5_Click writes on success, so a school verified earlier this year on this
        ' machine comes back filled in.
        school_pass.Text = ReadData("Software\LanlenixInfo\LanlenixTogether", 시도명 & 학교명 & 적용년도 & "학교등록번호", "")

        ' For this placeholder school name, class-id entry is blocked, because a class id needs a
        ' real school first.
        If 학교명 = "quarivio" Then
            ClassIdBox.Enabled = False
            Thak.Enabled = False
        End If

        ' Adds the 초등학교 suffix only when 학교명 lacks it; for example 학교명 "한빛" with region 경기 shows
        ' "한빛초등학교 [경기]".
        If InStr(학교명, "초등학교") > 0 Then
            Label47.Text = 학교명 & " [" & 시도명 & "]"
        Else
            Label47.Text = 학교명 & "초등학교 [" & 시도명 & "]"
        End If
        ' Rounds the corners of the six action buttons with radius 8 and then centres the form
        ' over the main window.
        RoundUI.ApplyRound(8, Button3, Button5, Button6, Button2, Button4, Button1)
        CenterUtil.CenterToMain(Me)

    End Sub
    Private Sub CmdIns_click(sender As Object, e As EventArgs)


    End Sub
    ''' <summary>
    ''' Plain If chain on tsido.Text. A region with no branch (재외한국, or text typed by hand) leaves
    ''' 시도전체학교명 unchanged from its previous value.
    ''' </summary>
    Sub 학교명검색하기()

        If tsido.Text = "서울" Then
            시도전체학교명 = MainNoticeLine1.Text
        ElseIf tsido.Text = "부산" Then
            시도전체학교명 = MainNoticeLine2.Text
        ElseIf tsido.Text = "대구" Then
            시도전체학교명 = MainNoticeLine3.Text
        ElseIf tsido.Text = "인천" Then
            시도전체학교명 = MainNoticeLine4.Text
        ElseIf tsido.Text = "광주" Then
            시도전체학교명 = MainNoticeLine5.Text
        ElseIf tsido.Text = "대전" Then
            시도전체학교명 = MainNoticeLine6.Text
        ElseIf tsido.Text = "울산" Then
            시도전체학교명 = MainNoticeLine7.Text
        ElseIf tsido.Text = "세종" Then
            시도전체학교명 = MainNoticeLine8.Text
        ElseIf tsido.Text = "경기" Then
            시도전체학교명 = MainNoticeLine9.Text
        ElseIf tsido.Text = "강원" Then
            시도전체학교명 = MainNoticeLine10.Text
        ElseIf tsido.Text = "충북" Then
            시도전체학교명 = MainNoticeLine11.Text
        ElseIf tsido.Text = "충남" Then
            시도전체학교명 = MainNoticeLine12.Text
        ElseIf tsido.Text = "전북" Then
            시도전체학교명 = MainNoticeLine13.Text
        ElseIf tsido.Text = "전남" Then
            시도전체학교명 = MainNoticeLine14.Text
        ElseIf tsido.Text = "경북" Then
            시도전체학교명 = MainNoticeLine15.Text
        ElseIf tsido.Text = "경남" Then
            시도전체학교명 = MainNoticeLine16.Text
        ElseIf tsido.Text = "제주" Then
            시도전체학교명 = MainNoticeLine17.Text
        End If
    End Sub
    ''' <summary>
    ''' Creates a password for a class id: checks region, school, id, password and confirmation in
    ''' that order, stopping at the first failure and focusing that field, then saves through 비밀번호저장
    ''' and closes only if the server accepted it.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        If tsido.Text = "" Then
            ShowMessage("알림", "시도명이 입력되지 않았습니다.", "", True)
            tsido.Focus()
            Exit Sub
        End If

        If tschool.Text = "" Then
            ShowMessage("알림", "학교명이 입력되지 않았습니다.", "", True)
            tschool.Focus()
            Exit Sub
        End If

        ' The stored school name never carries the suffix; for example "한빛초등학교" (6 characters)
        ' keeps Mid(…, 1, 2) = "한빛".
        If InStr(tschool.Text, "초등학교") > 0 Then
            tschool.Text = Mid(tschool.Text, 1, Len(tschool.Text) - 4) '초등학교 제거
        End If
            If ClassIdBox.Text = "" Then
                ShowMessage("알림", "학반 아이디가 입력되지 않았습니다.", "", True)
                ClassIdBox.Focus()
                Exit Sub
            End If
            If tpass.Text = "" Then
                ShowMessage("알림", "비밀번호가 입력되지 않았습니다.", "", True)
                tpass.Focus()
                Exit Sub
            End If

            ' Len counts characters, so any six characters pass this check, digits or not; the
            ' confirmation box must then match exactly.
            If Len(tpass.Text) <> 6 Then
                ShowMessage("알림", "비밀번호는 6자리로 입력해주세요.", "", True)
                tpass.Focus()
                Exit Sub
            Else
                If Tpass2.Text <> tpass.Text Then
                    ShowMessage("알림", "비밀번호 불일치", "", True)
                    tpass.Focus()
                    Exit Sub
                End If
            End If

        비밀번호저장(tpass.Text)
        ' 결과 is the form field set inside 비밀번호저장. On failure, that method may already have
        ' switched Panel_Main to Panel7 for a password change.
        If 결과 Then
            ShowMessage("알림", "등록완료.", "", True)
            ' Close does not stop this handler, so the shared region and school names are still
            ' updated after the form starts closing.
            Me.Close()
            If tsido.Text <> "" And tschool.Text <> "" Then
                시도명 = tsido.Text
                학교명 = tschool.Text
            End If
        Else
            ' Keeps the form on screen so the user can correct the input or use the
            ' change-password panel opened by 비밀번호저장.
            Me.Visible = True
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' Sends a new password for 학반아이디, with an empty current password, to the account server.
    ''' "123456" is the initial password Button2_Click passes in; any other value makes it use
    ''' tpass.Text. Precondition: 학반아이디 must already hold the intended id, since it is not read from
    ''' ClassIdBox here.
    ''' </summary>
    Private Sub 비밀번호저장(ByVal data As String)
        Dim passsave As String = ""

        If data = "123456" Then
            passsave = EncryptData("123456")
        Else
            passsave = EncryptData(tpass.Text)
        End If

        시도명 = tsido.Text
        학교명 = tschool.Text

        ' Example: Button2_Click passes "123456", so the server gets "123456" whatever tpass
        ' holds; Button1_Click passes tpass.Text, so both branches give the same value.
        Dim inputPassword As String = If(data = "123456", "123456", tpass.Text)

        결과 = EzAccountClient.SetPwAt(시도명, 학교명, 학반아이디, "", inputPassword)

        If Not 결과 Then
            ' A server message containing this phrase means the id already has a password. If the
            ' user agrees, Panel7 (change password) is shown and the method returns at once,
            ' skipping the generic error message, with 결과 still False.
            If EzAccountClient.LastMsg.Contains("지금 비밀번호") Then
                If ShowQuestion("알림", "아이디와 비밀번호가 이미 있습니다." + vbCrLf & "비밀번호를 변경하시겠습니까?", "") Then
                    Panel_Main.Visible = False
                    Panel7.Visible = True
                    Exit Sub
                End If
            End If
        End If
        If Not 결과 Then
            Dim msg As String = EzAccountClient.LastMsg
            ShowMessage("알림", If(msg = "", "저장하지 못했습니다.", msg), "", True)
        Else
            ' The per-id key region + school + "passtext_tc" + id is the one Label14_Click reads
            ' back to show a forgotten password on this machine.
            WriteData("Software\LanlenixInfo\LanlenixTogether", 시도명 & 학교명 & "passtext_tc" & 학반아이디, tpass.Text)
        End If
    End Sub
    ''' <summary>
    ''' Checks the typed password for ClassIdBox against the server and records the result in 비밀번호일치
    ''' and in local settings under 적용년도 &amp; id. It uses tsido.Text with the shared 학교명, while
    ''' 비번존재확인 uses the shared 시도명.
    ''' </summary>
    Public Sub 비번확인()

        학반아이디 = ClassIdBox.Text

        ' Derives the group from the first character only: "3-2" gives "3학년" and "전-1" gives "전담".
        ' Any other first character leaves 이지에듀그룹명 as it was.
        If Mid(ClassIdBox.Text, 1, 1) = "1" Or Mid(ClassIdBox.Text, 1, 1) = "2" Or Mid(ClassIdBox.Text, 1, 1) = "3" Or Mid(ClassIdBox.Text, 1, 1) = "4" Or Mid(ClassIdBox.Text, 1, 1) = "5" Or Mid(ClassIdBox.Text, 1, 1) = "6" Then
            이지에듀그룹명 = Mid(ClassIdBox.Text, 1, 1) & "학년"
        ElseIf Mid(ClassIdBox.Text, 1, 1) = "전" Then
            이지에듀그룹명 = "전담"
        End If

        ' The server count is read as follows: 0 means no password, a positive value means one
        ' exists, and a negative value means the server could not be reached.
        Dim 결과 As Integer = EzAccountClient.ExistsAt(tsido.Text, 학교명, 학반아이디)
        If 결과 = 0 Then
            EduMsg.Show("비밀번호가 존재하지 않음")
            ' No password on the server, so the locally remembered password for this year and id
            ' is cleared as well.
            WriteData("Software\LanlenixInfo\LanlenixTogether", 적용년도 & 학반아이디, "")
        ElseIf 결과 < 0 Then
            EduMsg.Show("서버에 연결하지 못했습니다. 인터넷 연결을 확인해 주세요.")
            비밀번호일치 = False
        Else
            If EzAccountClient.VerifyAt(tsido.Text, 학교명, 학반아이디, tpass.Text) Then
                비밀번호일치 = True
                ' Remembers the verified password so 비번존재확인 can prefill it later.
                WriteData("Software\LanlenixInfo\LanlenixTogether", 적용년도 & 학반아이디, tpass.Text)
            Else
                EduMsg.Show("비밀번호가 일치하지 않습니다.")
                비밀번호일치 = False
            End If
        End If


비밀번호확인:

    End Sub

    '비밀번호 존재 확인
    Public Sub 비번존재확인()

        학반아이디 = ClassIdBox.Text

        ' 비번존재확인 repeats the same first-character group mapping as 비번확인, then only checks
        ' existence, using the shared 시도명 and 학교명 rather than the text boxes.
        If Mid(ClassIdBox.Text, 1, 1) = "1" Or Mid(ClassIdBox.Text, 1, 1) = "2" Or Mid(ClassIdBox.Text, 1, 1) = "3" Or Mid(ClassIdBox.Text, 1, 1) = "4" Or Mid(ClassIdBox.Text, 1, 1) = "5" Or Mid(ClassIdBox.Text, 1, 1) = "6" Then
            이지에듀그룹명 = Mid(ClassIdBox.Text, 1, 1) & "학년"
        ElseIf Mid(ClassIdBox.Text, 1, 1) = "전" Then
            이지에듀그룹명 = "전담"
        End If

        Dim 결과 As Integer = EzAccountClient.ExistsAt(시도명, 학교명, 학반아이디)

        ' Both "none" (0) and "server unreachable" (negative) clear the remembered password, but
        ' only the 0 case tells the user.
        If 결과 <= 0 Then
            If 결과 = 0 Then
                EduMsg.Show("비밀번호가 존재하지 않음")
            End If
            WriteData("Software\LanlenixInfo\LanlenixTogether", 적용년도 & 학반아이디, "")
        Else

            ' The password exists on the server, so the copy saved by 비번확인 is put into tpass,
            ' masked, so the user need not type it.
            Dim 비번 As String = ReadData("Software\LanlenixInfo\LanlenixTogether", 적용년도 & 학반아이디, "")
            tpass.PasswordChar = "*"c
            tpass.Text = 비번
        End If
    End Sub

    ' SQL 문자열 값에 넣을 때 따옴표와 역슬래시를 이스케이프
    Private Shared Function SqlText(ByVal value As String) As String
        ' Backslashes are doubled before quotes are doubled; for example a\'b becomes a\\''b, so
        ' the value stays inside its single-quoted SQL literal.
        Return Replace(Replace(value, "\", "\\"), "'", "''")
    End Function

    ' 등록 창(form_user)도 이 조회를 쓴다: 시도·학교를 받아 주문 기록에서 사용권한을 읽는다.
    Friend Shared Sub 사용권한확인(sido As String, school As String)
        ' A Shared method cannot reach the instance xData, so it makes its own Class_Data. The
        ' outputs are the shared 투게더사용권한 and 학교웹등록번호, cleared first so that a lookup with no rows
        ' leaves them empty.
        Dim xData As New Class_Data

        투게더사용권한 = ""
        학교웹등록번호 = ""
        ' Counts order rows with a non-empty regi_number; more than one triggers the duplicate
        ' warning below.
        Dim 사용권한여부 As Integer = 0
        ' Dburl is set before each ExecuteRead; the second attempt below switches it and reruns
        ' the same query.
        Dburl = "http://orders.example/"

        Dim schoolname As String = ""
        ' The query expects the name without the four-character suffix, matching how the buttons
        ' store school names.
        If InStr(school, "초등학교") > 0 Then
            schoolname = Mid(school, 1, Len(school) - 4)
        Else
            schoolname = school
        End If

        ' Overseas schools are matched on name, area and year only; all other regions also require
        ' sc_type 초등학교. Rows come newest od_id first.
        If sido = "재외한국" Then
            sql = "select regi_number, item_type, sc_type, item_ip, item_serial, od_id from g4_item_order where school_name = '" & SqlText(schoolname) & "' and school_area = '" & SqlText(sido) & "' and item_version = '" & 적용년도 & "' order by od_id desc"
        Else
            sql = "select regi_number, item_type, sc_type, item_ip, item_serial, od_id from g4_item_order where school_name = '" & SqlText(schoolname) & "' and school_area = '" & SqlText(sido) & "' and item_version = '" & 적용년도 & "' and sc_type = '초등학교' order by od_id desc"
        End If

        '신청학교 확인 웹서버 1차
        If xData.ExecuteRead(sql) Then
            ' Each non-empty row overwrites the previous one, so the last row read wins. Example:
            ' with rows od_id 12 then 9, the values of order 9 remain and the count is 2.
            Do While xData.ReadNext
                If xData.Read(0) <> "" Then
                    학교웹등록번호 = xData.Read(0)
                    투게더사용권한 = xData.Read(1)
                    주문서웹아이피 = xData.Read(3)
                    주문서웹포트 = xData.Read(4)
                    주문서웹아이디 = xData.Read(5)
                    사용권한여부 = 사용권한여부 + 1
                    ' The first endpoint writes the permission under 적용년도 & "투게더사용권한".
                    WriteData("Software\LanlenixInfo\LanlenixTogether", 적용년도 & "투게더사용권한", 투게더사용권한)
                End If
            Loop
        Else
            ' The backup endpoint is tried only when ExecuteRead itself fails. A successful query
            ' that returns zero rows does not fall back.
            Dburl = "http://orders-backup.example/"
            '신청학교 확인 웹서버 2차
            If xData.ExecuteRead(sql) Then
                Do While xData.ReadNext
                    If xData.Read(0) <> "" Then
                        학교웹등록번호 = xData.Read(0)
                        투게더사용권한 = xData.Read(1)
                        주문서웹아이피 = xData.Read(3)
                        주문서웹포트 = xData.Read(4)
                        주문서웹아이디 = xData.Read(5)
                        사용권한여부 = 사용권한여부 + 1
                        ' The backup path writes the permission under the key without the 적용년도
                        ' prefix.
                        WriteData("Software\LanlenixInfo\LanlenixTogether", "투게더사용권한", 투게더사용권한)
                    End If
                Loop
            End If

        End If

        ' Duplicate orders are only reported; the values from the last row read are still used.
        ' The message uses the shared 학교명, not the school argument.
        If 사용권한여부 > 1 Then ShowMessage("quarivio 투게더", 학교명 & "초등학교 중복신청됨", "", True)

        ' An empty permission means no order row matched. Callers test 투게더사용권한 (Button3_Click_1)
        ' and 학교웹등록번호 (Button5_Click) themselves.
        If 투게더사용권한 = "" Then
            '학교명등록 quarivio 백그라운드 최종확인은 학교권한이나 학교명만으로는 안됨 학교ID
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Registers a new class id with the initial password. Region and school are taken from the
    ''' shared names set by a successful school check, not from what is typed in the boxes.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' This placeholder value means no school is registered yet, so no class id can be created.
        If 학교명 = "투클" Then
            ShowMessage("알림", "학교명 등록후 학급 아디디 등록이 가능합니다.", "", True)
            Exit Sub
        End If
        tsido.Text = 시도명
        tschool.Text = 학교명

        If tsido.Text = "" Then
            ShowMessage("알림", "시도명이 입력되지 않았습니다.", "", True)
            Exit Sub
        End If
        If tschool.Text = "" Then
            ShowMessage("알림", "학교명이 입력되지 않았습니다.", "", True)
            Exit Sub
        End If

        ' Strips a full 초등학교 suffix, or a 초교 suffix only when it forms the last two characters:
        ' for "한빛초교", Mid(s, 3) is "초교", leaving "한빛".
        If InStr(tschool.Text, "초등학교") > 0 Then
            tschool.Text = Mid(tschool.Text, 1, Len(tschool.Text) - 4) '초등학교 제거
        ElseIf InStr(tschool.Text, "초교") > 0 Then
            If Trim(Mid(tschool.Text, Len(tschool.Text) - 1)) = "초교" Then tschool.Text = Mid(tschool.Text, 1, Len(tschool.Text) - 2) '초교 제거
        End If

        ' The id must start with a grade 1–6 or 전 followed by a hyphen, for example "4-1";
        ' anything else is rejected before any server call.
        If Mid(ClassIdBox.Text, 1, 2) = "1-" Or Mid(ClassIdBox.Text, 1, 2) = "2-" Or Mid(ClassIdBox.Text, 1, 2) = "3-" Or Mid(ClassIdBox.Text, 1, 2) = "4-" Or Mid(ClassIdBox.Text, 1, 2) = "5-" Or Mid(ClassIdBox.Text, 1, 2) = "6-" Or Mid(ClassIdBox.Text, 1, 2) = "전-" Then
        Else
            ShowMessage("알림", "아이디를 바르게 입력하세요. ", "", True)
            Exit Sub
        End If

        학반아이디 = ClassIdBox.Text

        ' 0 means the id is free, so it is created; a positive value means it is taken; a negative
        ' value means the server could not be reached.
        Dim 결과 As Integer = EzAccountClient.ExistsAt(tsido.Text, tschool.Text, 학반아이디)
        If 결과 < 0 Then '0 없음 1이상 있음 음수는 서버연결 실패
            ShowMessage("알림", "서버에 연결하지 못했습니다. 인터넷 연결을 확인한 뒤 다시 해 주세요.", "", True)
        ElseIf 결과 = 0 Then
            ' The panels switch before the save. If 비밀번호저장 fails, its own message shows and the
            ' form stays open.
            Panel_Main.Visible = False
            Panel6.Visible = True
            비밀번호저장("123456")
            If Me.결과 Then
                ShowMessage("알림", 학반아이디 & "아이디가 등록되었습니다." + vbCrLf & vbCrLf & "최초비밀번호는 '123456' 입니다.", "", True)
                ' Remembers the last created id under the plain key "학반아이디".
                WriteData("Software\LanlenixInfo\LanlenixTogether", "학반아이디", 학반아이디)
                Me.Close()
            End If
        Else
            Dim 학반 As String = 학반아이디
            ShowMessage("알림", 학반 & " 아이디는 이미 사용중입니다. ", "", True)
            Exit Sub
        End If

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Shows the password saved on this computer by 비밀번호저장, using the shared region, school and
    ''' 학반아이디 to build the same key.
    ''' </summary>
    Private Sub Label14_Click(sender As Object, e As EventArgs) Handles Label14.Click
        Dim 비번 As String

        ShowMessage("알림", "비밀번호를 설정한 컴퓨터에서만 찾기가 가능합니다. ", "", True)

        비번 = ReadData("Software\LanlenixInfo\LanlenixTogether", 시도명 & 학교명 & "passtext_tc" & 학반아이디, "")

        If 비번 = "" Then
            ShowMessage("알림", "저장된 투클 비밀번호가 없습니다.", "", True)
            Exit Sub
        End If

        ShowMessage("알림", 비번 & " 입니다.", "", True)

        ' After a lookup, whatever is in the region and school boxes becomes the shared selection.
        If tsido.Text <> "" And tschool.Text <> "" Then
            시도명 = tsido.Text
            학교명 = tschool.Text
        End If

    End Sub

    ''' <summary>
    ''' Opens the change-password panel (Panel7) unless no school is registered yet.
    ''' </summary>
    Private Sub Label16_Click(sender As Object, e As EventArgs) Handles Label16.Click

        If 학교명 = "투클" Then
            ShowMessage("알림", "학교등록후 아디디 등록 및 비번변경이 가능합니다.", "", True)
            Exit Sub
        End If


        Panel_Main.Visible = False
        Panel7.Visible = True


    End Sub

    ''' <summary>
    ''' Hands over to Form_PassFrm1 and closes this form.
    ''' </summary>
    Private Sub Label15_Click(sender As Object, e As EventArgs) Handles Label15.Click
        Dim i As New Form_PassFrm1
        i.Show()
        Me.Close()

    End Sub

    Private Sub Label17_Click(sender As Object, e As EventArgs) Handles Label17.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Changes the class password. The current password must equal the shared 투클비밀번호 before the
    ''' server is asked, and both passwords must be six characters; the server call uses the shared
    ''' region, school and 학반아이디.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If TextBox11.Text = "" Then
            ShowMessage("알림", "현재 비밀번호를 입력하세요.", "", True)
            TextBox11.Focus()
            Exit Sub
        ElseIf 투클비밀번호 <> TextBox11.Text Then
            ShowMessage("알림", "현재 비밀번호가 일치하지 않습니다.", "", True)
            TextBox11.Focus()
            Exit Sub
        ElseIf TextBox22.Text = "" Then
            ShowMessage("알림", "새로운 비밀번호를 입력하세요.", "", True)
            TextBox22.Focus()
            Exit Sub
        ElseIf Len(TextBox11.Text) <> 6 Or Len(TextBox22.Text) <> 6 Then
            ShowMessage("알림", "비밀번호는 6자리로 입력하세요.", "", True)
            Exit Sub
        Else
            결과 = EzAccountClient.SetPwAt(시도명, 학교명, 학반아이디, TextBox11.Text, TextBox22.Text)
            If 결과 = True Then
                ShowMessage("알림", "비밀번호가 변경되었습니다.", "", True)
                ' Panel_Main is shown again on success; on failure the handler returns with the
                ' server message or a default.
                Panel_Main.Visible = True
            Else
                Dim errMsg As String = EzAccountClient.LastMsg
                ShowMessage("알림", If(errMsg = "", "바꾸지 못했습니다.", errMsg), "", True)
                Exit Sub
            End If

            If tsido.Text <> "" And tschool.Text <> "" Then
                시도명 = tsido.Text
                학교명 = tschool.Text
            End If

        End If

    End Sub

    Private Sub Label18_Click(sender As Object, e As EventArgs) Handles Label18.Click
        ' Deletion is two steps: this label only reveals Label20, which does the deletion.
        Label20.Visible = True
    End Sub

    ''' <summary>
    ''' Deletes the id's password on the server after an existence check and a confirmation. The
    ''' current password from tpass is required because DeletePwAt is given it.
    ''' </summary>
    Private Sub Label20_Click(sender As Object, e As EventArgs) Handles Label20.Click

        Dim 존재수 As Integer = EzAccountClient.ExistsAt(tsido.Text, tschool.Text, ClassIdBox.Text)
        If 존재수 < 0 Then '0 없음 1이상 있음 음수는 서버연결 실패
            ShowMessage("알림", "서버에 연결하지 못했습니다. 인터넷 연결을 확인해 주세요.", "", True)
            Exit Sub
        End If
        If 존재수 = 0 Then
            ShowMessage("알림", "저장된 비밀번호가 없습니다.", "", True)
            Exit Sub
        Else
            If Not ShowQuestion("알림", "아이디와 비밀번호가 삭제됩니다." & vbCrLf & vbCrLf & "지운 기록(시각·접속한 곳)은 서버에 남습니다.", "") Then Exit Sub
            Dim pw As String = tpass.Text
            If pw = "" Then
                ShowMessage("알림", "지금 비밀번호를 넣어 주세요." & vbCrLf & vbCrLf & "잊으셨다면 [비밀번호 지우기]에서 메일로 확인번호를 받아 지우실 수 있습니다.", "", True)
                Exit Sub
            End If
            결과 = EzAccountClient.DeletePwAt(tsido.Text, tschool.Text, ClassIdBox.Text, pw)
            If 결과 = True Then
                ShowMessage("알림", "비밀번호가 삭제되었습니다.", "", True)
            Else
                Dim errMsg As String = EzAccountClient.LastMsg
                ShowMessage("알림", If(errMsg = "", "지우지 못했습니다.", errMsg), "", True)
                Exit Sub
            End If
        End If

    End Sub

    Private Sub Label21_Click(sender As Object, e As EventArgs) Handles Label21.Click

    End Sub
    ''' <summary>
    ''' [수정일: 2018.08]
    ''' </summary>
    Private Sub Button3_Click_1(sender As Object, e As EventArgs) Handles Button3.Click

        ' Trimming first matters: with a trailing space, the four-character cut below would remove
        ' the space plus only three suffix characters.
        tschool.Text = tschool.Text.Trim

        If tsido.Text = "" Then
            ShowMessage("알림", "시도명이 입력되지 않았습니다.", "", True)
            tsido.Focus()
            Exit Sub
        End If
        If tschool.Text = "" Then
            ShowMessage("알림", "학교명이 입력되지 않았습니다.", "", True)
            tschool.Focus()
            Exit Sub
        End If


        If InStr(tschool.Text, "초등학교") > 0 Then
            tschool.Text = Mid(tschool.Text, 1, Len(tschool.Text) - 4) '초등학교 제거
        ElseIf InStr(tschool.Text, "초교") > 0 Then
            If Trim(Mid(tschool.Text, Len(tschool.Text) - 1)) = "초교" Then tschool.Text = Mid(tschool.Text, 1, Len(tschool.Text) - 2) '초교 제거
        End If

        '사용가능학교 구분
        사용권한확인(tsido.Text, tschool.Text)


        ' A permission containing E marks the school for use; the shared names take the typed
        ' region and school, and the form moves from Panel11 to Panel12 for the school password.
        If InStr(투게더사용권한, "E") > 0 Then
            If InStr(투게더사용권한, "E") > 0 Then 이지에듀사용학교 = True '[수정일: 2018.08]
            If 이지에듀사용학교 Then
                ShowMessage("알림", "" & tschool.Text & "초등학교 [" & tsido.Text & "]는 정식사용 가능합니다. " & vbCrLf & vbCrLf & " 학교 비밀번호를 입력해 주십시오.", "", True)
                시도명 = tsido.Text
                학교명 = tschool.Text
                Panel11.Visible = False
                Panel12.Visible = True
            Else
                If InStr(시도전체학교명, tschool.Text) > 0 Then
                    ShowMessage("알림", "" & tschool.Text & "초등학교 [" & tsido.Text & "]는 정식사용 가능합니다. ", "", True)
                    시도명 = tsido.Text
                    학교명 = tschool.Text
                End If
            End If
        Else
            ' No order with permission E was found. The application ends only when TRIES is 0;
            ' otherwise the user can try another name.
            ShowMessage("알림", tschool.Text & "초등학교 [" & tsido.Text & "]는 " & vbCrLf & vbCrLf & "지금 처리중인 학교이거나 quarivio 미등록 학교입니다.", "", True)
            If TRIES = 0 Then End
        End If
    End Sub

    Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        System.Diagnostics.Process.Start("http: //orders.example/goods_otherform_tc.php")

    End Sub


    ''' <summary>
    ''' Verifies the school password. It is accepted if it equals the registration number from the
    ''' order lookup, or if AdminGuard_A_Memory verifies it as an admin key; on success it stores
    ''' the school data, sets up the messenger server and opens form_user.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        If InStr(tschool.Text, "초등학교") > 0 Then
            tschool.Text = Mid(tschool.Text, 1, Len(tschool.Text) - 4) '초등학교 제거
        End If
        tschool.Text = tschool.Text.Trim
        ' The lookup refreshes 학교웹등록번호. When the school box is empty it is skipped, and the value
        ' from the previous lookup is compared.
        If tschool.Text <> "" Then
            사용권한확인(tsido.Text, tschool.Text)
        End If

        Dim 관리자통과 As Boolean = False

        ' The admin check runs only for a non-empty value that 관리자후보 accepts and that differs from
        ' the order's registration number. A Locked result shows the remaining seconds; any other
        ' non-success result counts as a normal failure below.
        If school_pass.Text.Trim <> "" AndAlso AdminGuard_A_Memory.관리자후보(school_pass.Text) Then
            If 학교웹등록번호 <> school_pass.Text Then
                Select Case AdminGuard_A_Memory.VerifyWithLock(school_pass.Text)
                    Case AdminGuard_A_Memory.VerifyResult.Success
                        관리자통과 = True
                    Case AdminGuard_A_Memory.VerifyResult.Locked
                        EduMsg.Show($"잠금 상태입니다. {AdminGuard_A_Memory.GetLockRemainingSeconds()}초 후 재시도")
                End Select
            End If
        End If

        If 학교웹등록번호 = school_pass.Text Or 관리자통과 Then

            ' Clears the failure count that 실패더하기 keeps for this trimmed school name.
            SchoolPassGate.성공지움(Trim(tschool.Text))

            학교명 = tschool.Text
            시도명 = tsido.Text

            '[수정일: 2018.02] 
            관리자모드 = 관리자통과

            ShowMessage("알림", "축하합니다! " + vbCrLf + vbCrLf + 학교명 + "초등학교(" + 시도명 + ") 인증 완료되었습니다.", "", True)

            '투게더에 사용된 quarivio 적용년도 파악학교명 없음(초등에서 사용하는 건 강제로 원드 초등으로 인식 중학등 고등은 나중에)
            등록 = "등록" & 적용년도 & ""

            '학교옵션에서 자동설정으로 조정 가능
            If 주문서웹아이피 = "" Or 주문서웹포트 = "" Or Val(주문서웹포트) = 0 Or Val(주문서웹포트) = 30000 Then
                ' A missing, zero or 30000 port, or an empty IP, means the order gives no usable
                ' server. With "WebServerUsing" False the method exits here, so the registration
                ' keys below are not written and form_user does not open.
                Dim 웹서버리셋여부 As Boolean = ReadData("Software\LanlenixInfo\LanlenixTogether", "WebServerUsing", True)
                If 웹서버리셋여부 = False Then
                    Exit Sub
                Else
                    '서버자동등록
                    서버자동등록()
                End If
            Else
                ' The order supplies a port. Both port keys are deleted and rewritten with it, and
                ' the IP is left as it is.
                ShowMessage("투게더", "투게더도 사용준비 되었습니다.", "", True)
                MessengerServerPortNo = CInt(주문서웹포트)
                DeleteData("Software\LanlenixInfo\LanlenixTogether", "MessengerServerPortNo")
                DeleteData("Software\LanlenixInfo\LanlenixTogether", "MessengerServerPortNoWeb")
                Application.DoEvents()
                WriteData("Software\LanlenixInfo\LanlenixTogether", "MessengerServerPortNo", MessengerServerPortNo)
                WriteData("Software\LanlenixInfo\LanlenixTogether", "MessengerServerPortNoWeb", MessengerServerPortNo)

            End If

            Trys = 0
            'quarivio 초등에서 사용되고 있음을 등록
            WriteData("Software\LanlenixInfo\LanlenixTogether", "학교등록번호", 학교웹등록번호)
            WriteData("Software\LanlenixInfo\LanlenixTogether", 시도명 & 학교명 & 적용년도 & "학교등록번호", 학교웹등록번호)
            WriteData("Software\LanlenixInfo\LanlenixTogether", "이지에듀시도명", 시도명)
            WriteData("Software\LanlenixInfo\LanlenixTogether", "이지에듀학교명", 학교명)
            Application.DoEvents()

            Label47.Text = 학교명 & "초등학교 [" & 시도명 & "]"
            ' form_user receives the verified region and school in its labels before it is shown,
            ' and then this form closes.
            Dim aform As New form_user
            aform.lsido.Text = 시도명
            aform.lschool.Text = 학교명
            aform.Show()
            Me.Close()
        Else
            ' 실패 횟수를 더하고, 최대 횟수에 이르면 잠금 안내
            Dim count As Integer = SchoolPassGate.실패더하기(Trim(tschool.Text))
            If count >= SchoolPassGate.최대시도 Then
                ShowMessage("알림", "" & tschool.Text & "초등학교 비밀번호를 " & CStr(SchoolPassGate.최대시도) & "번 틀려 " & CStr(SchoolPassGate.잠금시간분) & "분 동안 잠급니다.", "", True)
            Else
                ShowMessage("알림", "" & tschool.Text & "초등학교 비밀번호가 올바르지 않습니다. (" & CStr(count) & "/" & CStr(SchoolPassGate.최대시도) & ")" & vbCrLf & vbCrLf & "다시 확인 바랍니다. ", "", True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Works out the messenger server IP and port from the order, a downloaded address or
    ''' GetServerPort. When anything had to be worked out, it posts the values to the school-update
    ''' endpoint and renames group 00000 in the database. It then stores everything in local
    ''' settings.
    ''' </summary>
    Private Sub 서버자동등록()

        Dim 서버IP_자동설정 As Boolean = True


        MessengerServerIP = 주문서웹아이피
        ' Val before CInt turns an empty or non-numeric port into 0 instead of throwing.
        MessengerServerPortNo = CInt(Val(주문서웹포트))

        Try
            If 주문서웹아이피 = "" Then
                서버IP_자동설정 = False
                Dim client As New WebClient()
                Dim getip As String = ""
                Try
                    getip = client.DownloadString(ServerSettings.Value("MessengerIpUrl", "http://updates.example/together/webip.txt"))
                    ' An empty download falls back to a fixed address. A download error shows a
                    ' message and returns before any setting is written.
                    If getip.Length = 0 Then
                        MessengerServerIPWeb = "203.0.113.10"
                        MessengerServerIP = "203.0.113.10"
                    Else
                        MessengerServerIP = getip
                        MessengerServerIPWeb = getip
                    End If
                Catch ex As Exception
                    ShowMessage("투게더", "서버 주소를 받지 못했습니다." & vbCrLf & ex.Message, "", True)
                    Exit Sub
                End Try
            Else
                MessengerServerIPWeb = 주문서웹아이피
                MessengerServerIP = 주문서웹아이피
            End If

            ' For example "한빛초등학교[경기]", stored later as FullSchoolName.
            ServerSchoolName = 학교명 & "초등학교[" & 시도명 & "]"

            ' Ports 0 and 30000 are rejected, as in Button5_Click, and GetServerPort is used
            ' instead of the order's port.
            If 주문서웹포트 = "" Or Val(주문서웹포트) = 0 Or Val(주문서웹포트) = 30000 Then '강제로 나온 번호는 안됨
                서버IP_자동설정 = False
                GetServerPort()
            Else
                MessengerServerPortNoWeb = CInt(주문서웹포트)
            End If

            If 서버IP_자동설정 = False Then

                ' Sends the order id, the IP and the port as form fields s0–s2, plus a fixed u1
                ' field.
                Dim queryString As New NameValueCollection '웹 전송 이름,값 순서
                queryString.Add("s0", 주문서웹아이디)
                queryString.Add("s1", MessengerServerIPWeb)
                queryString.Add("s2", CStr(MessengerServerPortNoWeb))
                queryString.Add("u1", "YOUR_UPDATE_KEY")

                ' Left empty, so Post sends only the text fields and no file parts.
                Dim uploadFile As New NameValueCollection '로컬 경로 설정 txt파일
                Dim updateRequest As HttpWebRequest = CType(WebRequest.Create(ServerSettings.Value("SchoolUpdateUrl", "https://orders.example/schoolupdate.php")), HttpWebRequest)

                ' The response text is ignored. Post shows its own message if the response fails,
                ' but an error while opening the request stream reaches the Catch below.
                Post(updateRequest, queryString, uploadFile)
                Application.DoEvents()

                MessengerServerPortNo = MessengerServerPortNoWeb
                If Database.ServerConnect Then
                    If Database.Connect Then
                        'DB연결 성공
                        IsConnect = True
                    Else
                        'DB연결 실패
                        IsConnect = False
                        ShowMessage("투게더", "데이터베이스 연결실패", "", True)
                    End If
                Else
                    '서버연결 실패 
                    IsConnect = False
                    ShowMessage("투게더", "데이터베이스 연결실패", "", True)
                End If

                ' The group rename is attempted whether or not the connect succeeded; its result
                ' only decides whether the ready message appears.
                sql = "Update TB_CompanyGroup Set GroupName = '" & SqlText(Trim(학교명)) & "초등학교' where GroupID = '00000'"
                Database.Close()
                If Database.Execute(sql) Then
                    ShowMessage("투게더", "투게더도 사용준비 완료 되었습니다.", "", True)
                End If
                Database.DisConnect()
                Database.ServerDisconnect()

                서버IP_자동설정 = True
            End If

            ' The old port keys are deleted and then rewritten. Both IP keys get the Web IP and
            ' both port keys get the Web port.
            DeleteData("Software\LanlenixInfo\LanlenixTogether", "MessengerServerPortNo")
            DeleteData("Software\LanlenixInfo\LanlenixTogether", "MessengerServerPortNoWeb")
            Application.DoEvents()

            WriteData("Software\LanlenixInfo\LanlenixTogether", "MessengerServerIPWeb", MessengerServerIPWeb)
            WriteData("Software\LanlenixInfo\LanlenixTogether", "MessengerServerPortNoWeb", MessengerServerPortNoWeb)
            WriteData("Software\LanlenixInfo\LanlenixTogether", "MessengerServerIP", MessengerServerIPWeb)
            WriteData("Software\LanlenixInfo\LanlenixTogether", "MessengerServerPortNo", MessengerServerPortNoWeb)
            WriteData("Software\LanlenixInfo\LanlenixTogether", "FullSchoolName", ServerSchoolName)
            WriteData("Software\LanlenixInfo\LanlenixTogether", "학교명", 학교명 & "초등학교")
            WriteData("Software\LanlenixInfo\LanlenixTogether", "시도명", 시도명)
            WriteData("Software\LanlenixInfo\LanlenixTogether", "학교등록번호", 학교웹등록번호)
            Exit Sub

        Catch ex As Exception
            ShowMessage("투게더", "서버 자동등록 중 오류가 발생했습니다." & vbCrLf & ex.Message, "", True)
        End Try
    End Sub

    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click

        ' vbNullChar means the text is unmasked. The label text always names the action the next
        ' click will do.
        If school_pass.PasswordChar = vbNullChar Then
            school_pass.PasswordChar = "*"c
            Label4.Text = "비번 보이기"
        Else
            school_pass.PasswordChar = vbNullChar
            Label4.Text = "비번 감추기"
        End If
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' Shows Panel11 again, the school-search panel that Button3_Click_1 hides on success.
        Panel11.Visible = True

    End Sub

    Private Sub Label17_MouseLeave(sender As Object, e As EventArgs) Handles Label17.MouseLeave
        Label17.BackColor = Color.FromArgb(41, 128, 185)

    End Sub

    Private Sub Label17_MouseHover(sender As Object, e As EventArgs) Handles Label17.MouseHover

        Label17.BackColor = Color.FromArgb(31, 108, 162)
    End Sub

    ''' <summary>
    ''' Each blue button darkens to (31,108,162) on hover and returns to (41,128,185) on leave;
    ''' BackgroundImage is cleared so the colour shows.
    ''' </summary>
    Private Sub Button6_MouseLeave(sender As Object, e As EventArgs) Handles Button6.MouseLeave
        Button6.BackgroundImage = Nothing
        Button6.BackColor = Color.FromArgb(41, 128, 185)

    End Sub

    Private Sub Button6_MouseHover(sender As Object, e As EventArgs) Handles Button6.MouseHover
        Button6.BackgroundImage = Nothing
        Button6.BackColor = Color.FromArgb(31, 108, 162)

    End Sub

    ''' <summary>
    ''' The image-based buttons and labels swap resource images on hover and leave instead of
    ''' changing colour.
    ''' </summary>
    Private Sub Button2_MouseHover(sender As Object, e As EventArgs) Handles Button2.MouseHover

        Button2.Image = Resource_UI.DeepButton

    End Sub

    Private Sub Button2_MouseLeave(sender As Object, e As EventArgs) Handles Button2.MouseLeave
        Button2.Image = Resource_UI.GreenButton
    End Sub

    Private Sub Label16_MouseHover(sender As Object, e As EventArgs) Handles Label16.MouseHover
        Label16.Image = Resource_UI.GreenButton
    End Sub

    Private Sub Label16_MouseLeave(sender As Object, e As EventArgs) Handles Label16.MouseLeave
        Label16.Image = Resource_UI.LightButton
    End Sub

    Private Sub Button4_MouseHover(sender As Object, e As EventArgs) Handles Button4.MouseHover

        Button4.BackgroundImage = Nothing
        Button4.BackColor = Color.FromArgb(31, 108, 162)

    End Sub

    Private Sub Button4_MouseLeave(sender As Object, e As EventArgs) Handles Button4.MouseLeave
        Button4.BackgroundImage = Nothing
        Button4.BackColor = Color.FromArgb(41, 128, 185)
    End Sub

    Private Sub Label14_MouseHover(sender As Object, e As EventArgs) Handles Label14.MouseHover
        Label14.Image = Resource_UI.MiddleGreen
    End Sub

    Private Sub Label14_MouseLeave(sender As Object, e As EventArgs) Handles Label14.MouseLeave
        Label14.Image = Resource_UI.MiddleLight
    End Sub

    Private Sub Label15_MouseHover(sender As Object, e As EventArgs) Handles Label15.MouseHover
        Label15.Image = Resource_UI.MiddleGreen
    End Sub

    Private Sub Label15_MouseLeave(sender As Object, e As EventArgs) Handles Label15.MouseLeave
        Label15.Image = Resource_UI.MiddleLight
    End Sub

    Private Sub Button5_MouseHover(sender As Object, e As EventArgs) Handles Button5.MouseHover
        Button5.BackgroundImage = Nothing
        Button5.BackColor = Color.FromArgb(31, 108, 162)
    End Sub

    Private Sub Button5_MouseLeave(sender As Object, e As EventArgs) Handles Button5.MouseLeave
        Button5.BackgroundImage = Nothing
        Button5.BackColor = Color.FromArgb(41, 128, 185)

    End Sub

    Private Sub Button3_MouseHover(sender As Object, e As EventArgs) Handles Button3.MouseHover

        Button3.BackgroundImage = Nothing
        Button3.BackColor = Color.FromArgb(31, 108, 162)
    End Sub

    Private Sub Button3_MouseLeave(sender As Object, e As EventArgs) Handles Button3.MouseLeave
        Button3.BackgroundImage = Nothing
        Button3.BackColor = Color.FromArgb(41, 128, 185)
    End Sub

    Private Sub Panel_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel_Title.MouseMove
        ' Dragging only starts while the left button is held; xDrag is given the window handle so
        ' the title panel can move the form.
        If e.Button <> Windows.Forms.MouseButtons.Left Then
            Exit Sub
        End If

        xDrag(CInt(Me.Handle))
    End Sub

    ''' <summary>
    ''' Builds a multipart/form-data body by hand: one part per text field, then a header and raw
    ''' bytes per file, then the closing boundary. ContentLength is computed before writing, so the
    ''' bytes written must add up to exactly that total. It returns the response text, or Nothing
    ''' after showing the error.
    ''' </summary>
    Public Function Post(postRequest As HttpWebRequest, queryString As NameValueCollection, uploadFile As NameValueCollection) As String
        ' The hex tick count makes the boundary differ between requests.
        Dim boundary As String = "----------" & DateTime.Now.Ticks.ToString("x")
        Dim boundaryBytes As String = String.Format(vbCr & vbLf & "--{0}--" & vbCr & vbLf, boundary)
        postRequest.Method = "POST"
        postRequest.ContentType = Convert.ToString("multipart/form-data; boundary=") & boundary
        postRequest.Accept = "image/gif, image/x-xbitmap, image/jpeg, image/pjpeg, application/vnd.ms-excel, application/msword, application/x-shockwave-flash, */*"
        postRequest.KeepAlive = True

        Dim formDataBuilder As New StringBuilder() '쿼리부분
        For Each key As String In queryString.Keys
            Dim value As String = queryString.Get(key)
            formDataBuilder.AppendFormat("--{0}" & vbCr & vbLf & "Content-Disposition: form-data; name=""{1}""" & vbCr & vbLf & vbCr & vbLf & "{2}" & vbCr & vbLf, boundary, key, value)
        Next
        ' Encoding.Default is the system ANSI code page, so non-ASCII field values are sent in
        ' that code page, as are the headers and the response text.
        Dim formDataBytes As Byte() = Encoding.Default.GetBytes(formDataBuilder.ToString())

        '업로드 부분
        Dim bytesUpload As Long = 0
        ' Items alternate: each file's header bytes, then its FileInfo. The write loop below steps
        ' by 2, so two files give Count 4 and passes l = 0 and l = 2.
        Dim bytesList As New ArrayList '짝수 번째는 파일 헤더, 홀수 번째는 파일 정보
        For Each key As String In uploadFile.Keys
            Dim value As String = uploadFile.Get(key)
            Dim headerBuilder As New StringBuilder()
            headerBuilder.AppendFormat("--{0}" & vbCr & vbLf & "Content-Disposition: form-data; name=""{1}""; filename=""{2}""" & vbCr & vbLf & " Content-Type: application/octet-stream" & vbCr & vbLf & vbCr & vbLf, boundary, key, value)
            Dim fileHeaderBytes As Byte() = Encoding.Default.GetBytes(headerBuilder.ToString())
            bytesUpload += fileHeaderBytes.Length
            Dim fileInfo As New FileInfo(value)
            ' The file size is counted now; the contents are read only while writing, so a file
            ' that changes in between breaks the declared length.
            bytesUpload += fileInfo.Length

            bytesList.Add(fileHeaderBytes)
            bytesList.Add(fileInfo)
        Next

        '쿼리, 업로드 전송
        Dim boundaryByte As Byte() = Encoding.Default.GetBytes(boundaryBytes)
        ' Example: 300 bytes of fields, one 20-byte header with a 1000-byte file, and a 44-byte
        ' closing boundary give 1364.
        postRequest.ContentLength = formDataBytes.Length + bytesUpload + boundaryByte.Length
        Dim requestStream As Stream = postRequest.GetRequestStream()
        requestStream.Write(formDataBytes, 0, formDataBytes.Length)
        For l As Integer = 0 To bytesList.Count - 1 Step 2 '파일 2개면 bytesList.Count = 4
            Dim ByteColl As Byte() = CType(bytesList(l), Byte())
            Dim finfo As FileInfo = CType(bytesList(l + 1), FileInfo)

            Dim fs As New BinaryReader(finfo.OpenRead(), Encoding.Default)
            ' The whole file is read into memory; CInt limits a single file to what an Integer can
            ' hold.
            Dim data As Byte() = fs.ReadBytes(CInt(fs.BaseStream.Length))

            requestStream.Write(ByteColl, 0, ByteColl.Length)
            requestStream.Write(data, 0, data.Length)
            fs.Close()
        Next
        requestStream.Write(boundaryByte, 0, boundaryByte.Length)
        requestStream.Close()

        Dim response As HttpWebResponse = Nothing
        Try
            response = CType(postRequest.GetResponse(), HttpWebResponse)
            Dim responseReader As New StreamReader(response.GetResponseStream(), Encoding.Default)
            Dim responseData As String = responseReader.ReadToEnd()
            responseReader.Close()
            response.Close()
            Return responseData
        Catch ex As Exception
            EduMsg.Show(ex.Message)
        Finally
            If response IsNot Nothing Then response.Close()
        End Try
        Return Nothing
    End Function

    Private Sub Form_Sido_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Works from any control because KeyPreview is set in Form_Sido_Load.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    Private Sub tschool_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tschool.KeyDown
        ' Enter in the school box runs the same lookup as Button3; the handler ignores its
        ' arguments, so Nothing is passed.
        If e.KeyCode = Keys.Enter Then Button3_Click_1(Nothing, Nothing)
    End Sub

    Private Sub schoolpass_keyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles school_pass.KeyDown
        ' Enter in the school password box submits it through Button5_Click.
        If e.KeyCode = Keys.Enter Then Button5_Click(Nothing, Nothing)
    End Sub

End Class
