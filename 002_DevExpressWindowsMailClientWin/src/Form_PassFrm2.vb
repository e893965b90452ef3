Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports Connector3
Imports System.Security.Cryptography
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports DevExpress.WindowsMailClient.Win.Services

''' <summary>
''' Lets a user register, change, remove or request a reset of the four-digit password for the
''' current class ID, working against EzAccountClient and copying each success into the registry and
''' the main form. On load it shows the register panel (Panel6) or the change panel (Panel7)
''' depending on 이지에듀비번존재여부, or jumps straight to the forgot-password group when the caller set
''' 찾기로열기 before showing. It also starts a background fetch of password history. Registration runs
''' Button2_Click into 비밀번호저장, which leaves its outcome in the shared 결과 field for Button2_Click to
''' read; change and delete go through Button4_Click. Module-level values such as 학반아이디, 학교명 and
''' 적용년도 are read as already set when the form loads.
''' </summary>
Public Class Form_PassFrm2

    ' 필드(멤버 변수) 구역: 폼 전체에서 사용하는 변수 선언 영역입니다.
    Private 결과 As Boolean = False
    ''' <summary>
    ''' Holds the EncryptData result for the new password typed in Button4_Click.
    ''' </summary>
    Private 저장될비번 As String
    Private 저장이력 As String
    ''' <summary>
    ''' Counts failed change or delete attempts for this form instance; once it passes five, the
    ''' whole program ends.
    ''' </summary>
    Private Tries As Integer = 0
    ''' <summary>
    ''' The caller sets this before the form loads to open directly on the forgot-password group
    ''' instead of the register or change panel.
    ''' </summary>
    Public 찾기로열기 As Boolean = False
    Public xData As New Class_Data
    Private trys As Integer = 0

    ''' <summary>
    ''' 폼 핸들이 만들어질 때 앱 아이콘을 적용합니다.
    ''' </summary>
    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        ' The base call runs first so handle-created handling still happens. Any failure while
        ' loading the icon is swallowed, so the form opens without it.
        MyBase.OnHandleCreated(e)
        Try
            Me.Icon = DevExpress.WindowsMailClient.Win.EduAppIcon.앱아이콘(32)
        Catch
        End Try
    End Sub

    Private Sub Label_Title_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label_Title.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Passing the form handle to Module_App.xDrag while the left button is held lets the
            ' title label act as a drag handle for the window.
            Module_App.xDrag(Me.Handle)
        End If
    End Sub

    Private Sub Panel_Title_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_Title.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' The title panel drags the window the same way the title label does.
            Module_App.xDrag(Me.Handle)
        End If
    End Sub

    '####################################################################################################################################
    ''' <summary>
    ''' 단추:07 Click 버튼 클릭 시 호출되는 이벤트 핸들러입니다.
    ''' </summary>
    <Obsolete>
    Private Sub Button_07_Click(sender As Object, e As EventArgs) Handles Button7.Click
        ' Only mail1 is checked for emptiness; the address is then built as trimmed mail1, "@",
        ' trimmed mail2.
        If mail1.Text = "" Then
            ShowMessage("알림", "연락 받으실 메일주소를 입력하세요.", "", True)
            Return
        End If
        Dim 이메일주소 As String = mail1.Text.Trim + "@" + mail2.Text.Trim
        Cursor = Cursors.WaitCursor
        ' The check runs synchronously on the UI thread, so the wait cursor is restored right
        ' after it. A result of 0 is treated as a class still on the default 1111, so no reset
        ' mail is needed.
        Dim 메일계정상태 As Integer = EzAccountClient.Exists(학반아이디)
        Cursor = Cursors.Default
        If 메일계정상태 = 0 Then
            ShowMessage("알림", "이 학반은 기본 비밀번호 1111 을 씁니다." + vbCrLf + vbCrLf + "비밀번호 칸에 1111 을 넣고 로그인하세요." + vbCrLf + "(따로 바꾸신 적이 없어 지울 것이 없습니다.)", "", True)
            Return
        End If
        Dim 확인문구 As String = ""
        확인문구 = "비밀번호는 되살릴 수 없게 담기므로 알려 드릴 수 없습니다." + vbCrLf + vbCrLf
        확인문구 &= "대신 지금 비밀번호를 지워 드립니다." + vbCrLf
        확인문구 &= "지운 뒤 로그인 화면에서 기본 비밀번호 1111 로 들어가 새로 정하시면 됩니다." + vbCrLf + vbCrLf
        확인문구 &= 이메일주소 & " 로 확인번호를 보냅니다." + vbCrLf
        확인문구 &= 이메일주소 & " 로 [비밀번호 지우기] 링크를 보냅니다." + vbCrLf
        확인문구 &= "메일을 열어 그 링크를 누르시면 지워집니다." + vbCrLf + vbCrLf
        확인문구 &= "보낼까요?"
        ' If the user declines the confirmation, nothing is sent.
        If ShowQuestion("알림", 확인문구, "") = False Then Return
        Cursor = Cursors.WaitCursor
        Try
            ' If the request returns False, EzAccountClient.LastMsg supplies the service's text,
            ' with a generic retry message when that text is empty.
            Dim 요청결과 As Boolean = EzAccountClient.ForgetRequest(학반아이디, 이메일주소, "")
            Cursor = Cursors.Default
            If 요청결과 = False Then
                Dim msg2 As String = EzAccountClient.LastMsg()
                ShowMessage("알림", If(msg2 = "", "메일을 보내지 못했습니다. 잠시 뒤 다시 해 주세요.", msg2), "", True)
                Return
            End If
            ShowMessage("알림", 이메일주소 & " 로 메일을 보냈습니다." + vbCrLf + vbCrLf + "메일을 열어 [비밀번호 지우기] 링크를 눌러 주세요." + vbCrLf + "지운 뒤에는 기본 비밀번호 1111 로 들어가 새로 정하시면 됩니다." + vbCrLf + vbCrLf + "(링크는 10분 동안만 씁니다. 메일이 안 보이면 스팸함도 확인해 주세요.)", "", True)
            ' The form closes only after a successful request. Any exception goes to the Catch,
            ' which restores the cursor before reporting a connection problem.
            Me.Close()
        Catch
            Cursor = Cursors.Default
            ShowMessage("알림", "메일을 보내지 못했습니다. 인터넷 연결을 확인해 주세요.", "", True)
        End Try

    End Sub

    '#####################################################################################################################################################################################################################################
    ''' <summary>
    ''' 등록번호견주기 계산/변환 함수입니다.
    ''' </summary>
    Private Function 등록번호견주기(입력 As String) As Integer
        ' Passes 시도명, 학교명 and the input to EzAccountClient.RegnoCheck and returns its integer
        ' result unchanged.
        Return EzAccountClient.RegnoCheck(시도명, 학교명, 입력)
    End Function


    '############################################################################################################################################################################################################
    ''' <summary>
    ''' Form_Pass2 폼 로드/초기화 이벤트입니다.
    ''' </summary>
    Private Sub Form_Pass2(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The same caption goes into all three text boxes. For example, 학교명 "한빛" and 학반아이디 "3-2"
        ' give "한빛초등학교 [3-2]".
        TextBox6.Text = 학교명 + "초등학교" + " [" + 학반아이디 + "]"
        TextBox2.Text = 학교명 + "초등학교" + " [" + 학반아이디 + "]"
        TextBox1.Text = 학교명 + "초등학교" + " [" + 학반아이디 + "]"
        ' An existing password opens the change panel; otherwise the register panel opens. The
        ' window and title texts follow the choice.
        If 이지에듀비번존재여부 Then
            Panel7.Visible = True
            Panel6.Visible = False
            Text = "비밀번호 변경"
            Label_Title.Text = "비밀번호 변경"
        Else
            Panel6.Visible = True
            Panel7.Visible = False
            Text = "비밀번호 등록"
            Label_Title.Text = "비밀번호 등록"
        End If
        관리자.Visible = 관리자모드 OrElse 학교명 = "소망사랑"

        ' Rounds the corners of the three action buttons with radius 8.
        Call RoundUI.ApplyRound(8, Button4, Button2, Button7)
        ' 찾기바로가기
        If 찾기로열기 = True Then
            ' Reuses Label15_Click to hide both panels and show Group_01, then replaces the titles
            ' set above.
            Call Label15_Click(Nothing, Nothing)
            Me.Text = "비밀번호 잊었을 때"
            Label_Title.Text = "비밀번호 잊었을 때 — 메일 확인 후 지우기"
        End If

        Call CenterUtil.CenterToMain(Me)

        ' 비밀번호 이력을 뒤에서 받아 와 최근 것을 알려 줍니다.
        Try
            ' Copying the class ID into a local fixes the value the background lambda uses at the
            ' moment the form loads.
            Dim ClassId As String = 학반아이디
            ' The history call runs off the UI thread so loading is not blocked. A failed call or
            ' an empty list ends the task silently.
            Task.Run(
    Sub()
        Dim Entries As List(Of String) = Nothing
        Try
            Entries = EzAccountClient.PwHistory(ClassId, "")
        Catch
        End Try
        If Entries Is Nothing OrElse Entries.Count = 0 Then Return
        Try
            ' BeginInvoke moves the message back onto the UI thread that owns the form. A failure
            ' here, such as the form already being closed, is ignored.
            Me.BeginInvoke(New VoidAction(
                Sub()
                    ' Shows at most the last five entries. With 8 entries, 시작 = 3 and GetRange(3,
                    ' 5) takes entries 3 to 7; with 3 entries, 시작 = 0 and all three are shown.
                    Dim 시작 As Integer = Math.Max(0, Entries.Count - 5)
                    Dim 이력문구 As String = "이 학반 비밀번호에 있었던 일입니다." & vbCrLf & vbCrLf & String.Join(vbCrLf, Entries.GetRange(시작, Entries.Count - 시작).ToArray()) & vbCrLf & vbCrLf & "모르는 일이면 본사로 알려 주세요."
                    ShowMessage("비밀번호 이력", 이력문구, "", True)
                End Sub))
        Catch
        End Try
    End Sub)
        Catch ex As Exception
        End Try

    End Sub
    '############################################################################################################################################################################################################
    ''' <summary>
    ''' Label1 Click 버튼 클릭 시 호출되는 이벤트 핸들러입니다.
    ''' </summary>
    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click
        ' 유저화면 했다가 메인창으로
        If 비번변경출발 = "user" Then
            ' When the change started from the user screen, the first open form_user is made
            ' visible again; any other origin returns to Form_Main.
            For Each f As Form In Application.OpenForms
                If TypeOf f Is form_user Then
                    f.Visible = True
                    Exit For
                End If
            Next
        Else
            Form_Main.Visible = True
        End If

        ' This form closes after the previous window is shown again.
        Close()
    End Sub


    '##############################################################################################################################################################################################################
    ''' <summary>
    ''' 관리자 메뉴 Click 버튼 클릭 시 호출되는 이벤트 핸들러입니다.
    ''' </summary>
    Private Sub Label5_Click(sender As Object, e As EventArgs) Handles 관리자.Click

        ' Opens Form_PassFrm1 modally with this form as owner; Using disposes it once ShowDialog
        ' returns.
        Using formpasse As Form_PassFrm1 = New Form_PassFrm1
            formpasse.ShowDialog(Me)
        End Using


    End Sub

    '##############################################################################################################################################################################################################
    ''' <summary>
    ''' 버튼2 Click 버튼 클릭 시 호출되는 이벤트 핸들러입니다.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        ' The checks run in order: class ID, empty password, length exactly 4, confirmation match.
        ' Each failure returns early, and the last three put focus back on tpass.
        If 학반아이디 = "" Then
            ShowMessage("알림", "학반 아이디가 입력되지 않았습니다.", "", True)
            Return
        ElseIf tpass.Text = "" Then
            ShowMessage("알림", "비밀번호가 입력되지 않았습니다.", "", True)
            tpass.Focus()
            Return
        ElseIf Not Len(tpass.Text) = 4 Then
            ShowMessage("알림", "비밀번호는 4자리로 입력해주세요.", "", True)
            tpass.Focus()
            Return
        ElseIf Tpass2.Text <> tpass.Text Then
            ShowMessage("알림", "비밀번호 불일치", "", True)
            tpass.Focus()
            Return
        Else
            비밀번호저장(tpass.Text)
            If 결과 = True Then
                ShowMessage("알림", "등록완료.", "", True)
                Close()
                Form_Main.Visible = True
                Return
            End If
        End If

        ' Reached when saving failed, including when 비밀번호저장 switched to the change panel, so the
        ' form stays on screen.
        Me.Visible = True

    End Sub

    '###################################################################################################################################################################################################
    ''' <summary>
    ''' 비밀번호저장 처리 함수입니다.
    ''' </summary>
    Private Sub 비밀번호저장(data As String)
        Dim 암호화 As String = ""
        If data = "1111" Then
            암호화 = EncryptData("1111")
        Else
            암호화 = EncryptData(tpass.Text)
        End If
        ' 서버에 보낼 비밀번호는 평문. 기본(1111)이면 1111, 직접 설정이면 입력한 4자리.
        Dim pw = If(data = "1111", "1111", tpass.Text)
        결과 = EzAccountClient.SetPw(학반아이디, "", pw)
        ' A failure whose LastMsg contains "지금 비밀번호" is treated as the class already having a
        ' password. If the user agrees, the change panel is shown and the method returns before
        ' any error message.
        If 결과 = False Then
            If EzAccountClient.LastMsg().Contains("지금 비밀번호") Then
                If ShowQuestion("알림", "아이디와 비밀번호가 이미 있습니다." + vbCrLf + "비밀번호를 변경하시겠습니까?", "") Then
                    Panel6.Visible = False
                    Panel7.Visible = True      '====>  동일 아이디시 비번변경 창 출력
                    Return
                End If
            End If
        End If

        ' Still False here means either a different failure or a declined switch; the service text
        ' is shown when it has one.
        If 결과 = False Then
            Dim msg As String = EzAccountClient.LastMsg()
            ShowMessage("알림", If(msg = "", "저장하지 못했습니다.", msg), "", True)
        Else
            ' On success the typed four digits go into a registry value named from school, year,
            ' "passtext_E" and class ID. The ID and password are also copied into Form_Main's
            ' login fields.
            WriteData("Software\LanlenixInfo\LanlenixTogether", 학교명 & 적용년도 & "passtext_E" & 학반아이디, tpass.Text)
            Form_Main.CmbNum.Text = 학반아이디
            Form_Main.tPass.Text = tpass.Text
            ShowMessage("알림", "비밀번호가 저장되었습니다.", "", True)
            Form_Main.비번존재확인()       '===>  골뱅이 변경을 위해( 비밀번호 변경후 추가 )
        End If
    End Sub
    '################################################################################################################################################################################################
    ''' <summary>
    ''' 버튼4 Click 버튼 클릭 시 호출되는 이벤트 핸들러입니다.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        ' Trimming happens before the length checks, so surrounding spaces do not count toward the
        ' four characters.
        Tnumber3.Text = Trim(Tnumber3.Text)
        Tnumber4.Text = Trim(Tnumber4.Text)

        ' With check2 (remove password) ticked, all validation is skipped and 다음 passes Tnumber3
        ' to DeletePw as typed.
        If check2.Checked = True Then GoTo 다음
        ' Both lengths must be at least 4, not exactly 4, so a new password such as "12345" is
        ' accepted.
        If Len(Tnumber3.Text) < 4 Then
            ShowMessage("알림", "현재비밀번호 4자리 숫자를 입력하세요", "", True)
            Tnumber3.Focus()
            Return
        End If
        If Len(Tnumber4.Text) < 4 Then
            ShowMessage("알림", "변경할 비밀번호 4자리이상 숫자를 입력하세요", "", True)
            Tnumber4.Focus()
            Return
        End If

        If Tnumber3.Text = Tnumber4.Text Then
            ShowMessage("알림", "현재비밀번호와 변경할 비밀번호가 같습니다. ", "", True)
            Return
        End If

        ' IsNumeric rejects non-numeric input and clears only the offending box before refocusing
        ' it.
        If Len(Tnumber3.Text) > 0 Then
            If Not IsNumeric(Tnumber3.Text) Then
                ShowMessage("알림", "숫자만 입력가능합니다.", "", True)
                Tnumber3.Text = ""
                Tnumber3.Focus()
                Return
            End If
        End If

        If Len(Tnumber4.Text) > 0 Then
            If Not IsNumeric(Tnumber4.Text) Then
                ShowMessage("알림", "숫자만 입력가능합니다.", "", True)
                Tnumber4.Text = ""
                Tnumber4.Focus()
                Return
            End If
        End If
        저장될비번 = EncryptData(Tnumber4.Text)

다음:

        ' Deletion needs confirmation; declining returns without touching Tries. A False from
        ' DeletePw falls through to the failure count below.
        If check2.Checked = True Then
            If ShowQuestion("알림", " 로그인시 비밀번호를 사용하지 않겠습니까? ", "") Then
                결과 = EzAccountClient.DeletePw(학반아이디, Tnumber3.Text)
                If 결과 = True Then
                    Form_Main.비번존재확인()       '===>  골뱅이 변경을 위해( 비밀번호 변경후 추가 )
                    ' Label1_Click restores the previous window and closes this form before the
                    ' confirmation message is shown.
                    Me.Label1_Click(Nothing, Nothing)
                    ShowMessage("알림", "비밀번호가 삭제되었습니다.", "", True)
                    Return
                End If
            Else
                Return
            End If
        Else
            결과 = EzAccountClient.SetPw(학반아이디, Tnumber3.Text, Tnumber4.Text)
        End If

        ' Every failed SetPw or DeletePw adds one to Tries and shows the count; the third failure,
        ' for example, appends " (3회 실패)". On the sixth failure Tries becomes 6, which is more
        ' than 5, and End stops the program.
        If 결과 = False Then
            Tries += 1
            Dim msg As String = EzAccountClient.LastMsg()
            ShowMessage("알림", (If(msg = "", "현재 비밀번호가 바르지 않습니다.", msg)) & " (" & Tries & "회 실패)", "", True)
            Tnumber3.Focus()
            If Tries > 5 Then
                ShowMessage("알림", "프로그램을 종료합니다.", "", True)
                End
            End If

        Else
            ' The new password replaces the registry value written at registration and fills
            ' Form_Main's password box.
            WriteData("Software\LanlenixInfo\LanlenixTogether", 학교명 & 적용년도 & "passtext_E" & 학반아이디, Tnumber4.Text)
            ShowMessage("알림", "비밀번호가 변경되었습니다.", "", True)
            Form_Main.tPass.Text = Tnumber4.Text
        End If


    End Sub

    Private Sub Label20_Click(sender As Object, e As EventArgs) Handles Label20.Click

    End Sub


    '#########################################################################################################################################################################################################################################################
    ''' <summary>
    ''' Label14 비밀번호확인 Click 버튼 클릭 시 호출되는 이벤트 핸들러입니다.
    ''' </summary>
    Private Sub Label14_Click(sender As Object, e As EventArgs) Handles Label14.Click
        ' The message only says where the password can be viewed; no password value is read or
        ' shown.
        Dim 문자열3 As String = ""
        문자열3 = 학반아이디 & "님의 비밀번호는 비밀번호를 설치한 컴퓨터에서" & vbCrLf & vbCrLf
        문자열3 &= "로그인 화면의 비밀번호입력 보이기 버튼을 눌러 확인 가능합니다."
        ShowMessage("알림", 문자열3, "", True)
    End Sub

    '############################################################################################################################################################################################################################################################
    ''' <summary>
    ''' Label15 비밀번호 찾기 Click 버튼 클릭 시 호출되는 이벤트 핸들러입니다.
    ''' </summary>
    Private Sub Label15_Click(sender As Object, e As EventArgs) Handles Label15.Click


        ' Hiding both panels leaves Group_01 as the only visible section, which is the
        ' forgot-password view.
        Panel7.Visible = False
        Panel6.Visible = False
        Group_01.Visible = True

    End Sub

#Region " 단축기 "

    ''' <summary>
    ''' Resolves the local host name through DNS and returns the first IPv4 (InterNetwork) address.
    ''' If there is none, it returns an empty string.
    ''' </summary>
    Public Function GetIP() As String
        Dim ipaddress As String = String.Empty
        Dim hostentry As System.Net.IPHostEntry
        hostentry = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName())
        Dim IPAddresslist() As System.Net.IPAddress = hostentry.AddressList
        Dim ipa As System.Net.IPAddress
        For Each ipa In IPAddresslist
            If ipa.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                ipaddress = ipa.ToString()
                Exit For
            End If
        Next
        Return ipaddress
    End Function

#End Region

End Class
