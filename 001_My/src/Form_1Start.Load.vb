' Sets up the start window: on load it restores the user's saved state from the registry key
' Software\LanlenixInfo\LanlenixTogether and derives the school year, grade and semester. It then
' fills the title controls and builds the subject buttons through 과목표시. The load handler fills
' shared variables such as 내예문시작점, 내아이디, 내학년, 적용학기, 대분류 and the two 중분류 values, and 과목표시 reads
' them when it runs. For this reason 과목표시 must run after those registry reads. Once the form is
' shown, the Shown handler writes the ID back to the registry. The remaining handlers switch to
' the main form, resize or close the window, or call 저장 with a one-letter argument.
Imports System.Data.Common
Imports System.Data.DataSet
Imports System.Data.SqlClient.SqlConnection
Imports System.Console
Imports System.Data.OleDb
Imports System.ServiceProcess
Imports MySql.Data.MySqlClient
Imports System.Runtime.InteropServices
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint
Imports System.Windows.Forms
Imports System.Web
Imports System.Web.Script.Serialization

Partial Public Class Form_1Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the wait cursor first and restores the default cursor only as the last step. Any
    ''' exception that escapes in between leaves the wait cursor in place.
    ''' </summary>
    Private Sub Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FpMy.AllowDrop = True
        Cursor = Cursors.WaitCursor
        my_email.Text = 내메일
        MySqlConnect = "server=db.example;port=38500;database=lanlenix;uid=root;pwd=YOUR_PASSWORD"
        폼로드완료 = False
        ' An empty 프로그램스타트 falls back to "알리미". A value that is already set is kept.
        If 프로그램스타트 = "" Then
            프로그램스타트 = "알리미"
        End If
        DoubleBuffer(Panel_Ttile)
        DoubleBuffer(Panel_OutLine)
        DoubleBuffer(Panel_Lower)
        ' The read is wrapped in an empty Try, so a failing registry read leaves 내예문시작점 at its
        ' previous value.
        Try
            내예문시작점 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문시작점", "")
        Catch
        End Try
        Try
            ' Picks which registry value becomes 일정관리그룹명, based on the start point. A start point
            ' ending in "주간학습" also hides this form.
            If Microsoft.VisualBasic.Right(내예문시작점, 4) = "주간학습" Then
                일정관리그룹명 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "이지에듀그룹명", "")
                Me.Visible = False
            Else
                If 내예문시작점 = "학급경영" Then
                    일정관리그룹명 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "이지에듀그룹명", "")
                Else
                    If 내예문시작점 = "투게더" Then
                        일정관리그룹명 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "LoginPart", "")
                    Else
                        If 내예문시작점 = "이지에듀스타트" Then
                            일정관리그룹명 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "이지에듀그룹명", "")
                        Else
                            일정관리그룹명 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "LoginPart", "")
                        End If
                    End If
                End If
            End If
        Catch
        End Try
        ' Compares the zero-padded "MMdd" strings as text, which matches date order. A school year
        ' starts on 1 March: 15 Feb 2025 gives "0215" < "0301", so the year is 2024, while 1 Mar
        ' 2025 gives "0301", so the year is 2025.
        If Format(Now, "MMdd") < "0301" Then
            적용년도 = Val(Format(Now, "yyyy") - 1)
        Else
            적용년도 = Format(Now, "yyyy")
        End If
        ' B_11 to B_16 label six consecutive years counting back from 적용년도. For 2025 they read
        ' 2025 down to 2020, each followed by "학년도".
        B_11.Text = 적용년도 & "학년도"
        B_12.Text = 적용년도 - 1 & "학년도"
        B_13.Text = 적용년도 - 2 & "학년도"
        B_14.Text = 적용년도 - 3 & "학년도"
        B_15.Text = 적용년도 - 4 & "학년도"
        B_16.Text = 적용년도 - 5 & "학년도"
        Text = "투게더알리미"
        시도명 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "시도명", "경기")
        학교명 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "학교명", "투게더초등학교")
        ' An empty start point tries the 이지에듀아이디 value first and falls back to LoginID when that
        ' is empty. Other start points read one fixed value, chosen by their first four
        ' characters.
        If 내예문시작점 = "" Then
            내아이디 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "이지에듀아이디", "")
            If 내아이디 = "" Then
                내아이디 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "LoginID", "")
            End If
        ElseIf Mid(내예문시작점, 1, 4) = "quarivio" Or Mid(내예문시작점, 1, 4) = "주간학습" Then
            내아이디 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "이지에듀아이디", "")
        Else
            내아이디 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "LoginID", "")
        End If
        적용학기 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "이지에듀학기", "1학기")

        적용과목 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문관리과목", "")
        대분류 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문대분류", "")
        중분류창체 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문창체중분류", "")
        중분류행동 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문행동중분류", "")
        내예문공유여부 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문공유여부", False)
        ' The sharing flag is read with a default of False, so the checkbox starts unchecked on a
        ' first run.
        CheckBox1.Checked = 내예문공유여부
        ' While sharing is on, the checkbox is locked until the stored "yyyyMMdd" date is reached.
        ' These are fixed-width strings, so text comparison matches date order. For example,
        ' "20250310" > "20250301" keeps the box disabled on 1 Mar 2025.
        If 내예문공유여부 Then
            Dim 내예문공유취소가능날짜 As String
            내예문공유취소가능날짜 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문공유취소가능날짜", "20000101")
            If 내예문공유취소가능날짜 > Format(Now, "yyyyMMdd") Then
                CheckBox1.Enabled = False
            Else
                CheckBox1.Enabled = True
            End If
        End If
        ' A seven-character semester is treated as a year prefix plus the semester. Mid from
        ' position 5 keeps the last three characters, so "20241학기" becomes "1학기".
        If Len(적용학기) = 7 Then
            적용학기 = Mid(적용학기, 5)
            ComboBox2.Text = 적용학기
        Else
            ComboBox2.Text = 적용학기
        End If
        이지에듀설치경로 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "이지에듀설치경로" & 적용년도, "")
        ' The first character of the ID sets the grade. "전" forces "6학년". A digit from 1 to 6
        ' becomes that grade. Any other character only shows the raw ID and leaves 내학년 at its
        ' previous value.
        If Mid(내아이디, 1, 1) = "전" Then
            내아이디라벨.Text = "전담교사"
            내학년 = "6학년"
            ComboBox1.Text = "6학년"
        ElseIf Mid(내아이디, 1, 1) = "1" Or Mid(내아이디, 1, 1) = "2" Or
              Mid(내아이디, 1, 1) = "3" Or Mid(내아이디, 1, 1) = "4" Or
              Mid(내아이디, 1, 1) = "5" Or Mid(내아이디, 1, 1) = "6" Then
            내아이디라벨.Text = Mid(내아이디, 1, 1) & "학년"
            ComboBox1.Text = Mid(내아이디, 1, 1) & "학년"
            내학년 = Mid(내아이디, 1, 1) & "학년"
        Else
            내아이디라벨.Text = 내아이디
        End If
        If 학교명 = "투게더초등학교" Or 학교명 = "투게더" Or 학교명 = "" Then
        End If
        If InStr(학교명, "초등학교") > 0 Then
            학교명 = Mid(학교명, 1, Len(학교명) - 4)
        End If
        school.Text = "[" & 시도명 & "] " & 학교명 & "초등학교"

        과목표시()

        ' A saved subject sets 적용과목2 to "선별" and runs 조회 right away. With no saved subject, the
        ' handler for the first subject link is called with Nothing arguments, as if it had been
        ' clicked.
        If 적용과목 <> "" Then
            적용과목2 = "선별"
            조회()
        Else
            k1_LinkClicked(Nothing, Nothing)
        End If

        '사랑사랑은 학년변경 가능
        If 학교명 = "사랑사랑" Then
            ' Only the school "사랑사랑" unlocks the grade combo box and Button8. For every other
            ' school, both keep their designer state.
            ComboBox1.Enabled = True
            Button8.Visible = True
        End If
        Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Rebuilds the subject links k1 to k10 and the sub-category buttons C1 to C5 from 대분류, 내학년,
    ''' 적용학기 and the two 중분류 values. It hides all ten k links first, so links left over from an
    ''' earlier call never stay visible.
    ''' </summary>
    Public Sub 과목표시()
        ' 선택한 분류의 과목을 표시한다

        k1.Visible = False
        k2.Visible = False
        k3.Visible = False
        k4.Visible = False
        k5.Visible = False
        k6.Visible = False
        k7.Visible = False
        k8.Visible = False
        k9.Visible = False
        k10.Visible = False
        ' 교과 hides all three sub-panels. Grades 1 and 2 get 국어 and 수학 plus four themed links that
        ' change with the semester. Grades 3 and 4 get nine subjects, and grades 5 and 6 get ten,
        ' adding 실과. A 내학년 outside these cases shows no links.
        If 대분류 = "교과" Then
            JPanel.Visible = False
            hPanel.Visible = False
            cPanel.Visible = False
            If Mid(내학년, 1, 1) = "1" Then
                k1.Text = "국어"
                k1.Visible = True
                k2.Text = "수학"
                k2.Visible = True
                If 적용학기 = "1학기" Then
                    k3.Text = "학교"
                    k3.Visible = True
                    k4.Text = "사람들"
                    k4.Visible = True
                    k5.Text = "우리나라"
                    k5.Visible = True
                    k6.Text = "탐험"
                    k6.Visible = True
                Else
                    k3.Text = "하루"
                    k3.Visible = True
                    k4.Text = "약속"
                    k4.Visible = True
                    k5.Text = "상상"
                    k5.Visible = True
                    k6.Text = "이야기"
                    k6.Visible = True
                End If
            ElseIf Mid(내학년, 1, 1) = "2" Then
                k1.Text = "국어"
                k1.Visible = True
                k2.Text = "수학"
                k2.Visible = True
                If 적용학기 = "1학기" Then
                    k3.Text = "나"
                    k3.Visible = True
                    k4.Text = "자연"
                    k4.Visible = True
                    k5.Text = "마을"
                    k5.Visible = True
                    k6.Text = "세계"
                    k6.Visible = True
                Else
                    k3.Text = "계절"
                    k3.Visible = True
                    k4.Text = "인물"
                    k4.Visible = True
                    k5.Text = "물건"
                    k5.Visible = True
                    k6.Text = "기억"
                    k6.Visible = True
                End If
            ElseIf Mid(내학년, 1, 1) = "3" Or Mid(내학년, 1, 1) = "4" Then

                k1.Text = "국어"
                k1.Visible = True
                k2.Text = "사회"
                k2.Visible = True
                k3.Text = "도덕"
                k3.Visible = True
                k4.Text = "수학"
                k4.Visible = True
                k5.Text = "과학"
                k5.Visible = True
                k6.Text = "체육"
                k6.Visible = True
                k7.Text = "음악"
                k7.Visible = True
                k8.Text = "미술"
                k8.Visible = True
                k9.Text = "영어"
                k9.Visible = True
            ElseIf Mid(내학년, 1, 1) = "5" Or Mid(내학년, 1, 1) = "6" Then
                k1.Text = "국어"
                k1.Visible = True
                k2.Text = "사회"
                k2.Visible = True
                k3.Text = "도덕"
                k3.Visible = True
                k4.Text = "수학"
                k4.Visible = True
                k5.Text = "과학"
                k5.Visible = True
                k6.Text = "실과"
                k6.Visible = True
                k7.Text = "체육"
                k7.Visible = True
                k8.Text = "음악"
                k8.Visible = True
                k9.Text = "미술"
                k9.Visible = True
                k10.Text = "영어"
                k10.Visible = True
            ElseIf Mid(내학년, 1, 1) = "전" Then '전담
                k1.Text = "국어"
                k1.Visible = True
                k2.Text = "사회"
                k2.Visible = True
                k3.Text = "도덕"
                k3.Visible = True
                k4.Text = "수학"
                k4.Visible = True
                k5.Text = "과학"
                k5.Visible = True
                k6.Text = "실과"
                k6.Visible = True
                k7.Text = "체육"
                k7.Visible = True
                k8.Text = "음악"
                k8.Visible = True
                k9.Text = "미술"
                k9.Visible = True
                k10.Text = "영어"
                k10.Visible = True
            Else
            End If
        ElseIf 대분류 = "창체" Then
            k1.Text = "자율"
            k1.Visible = True
            k2.Text = "동아리"
            k2.Visible = True
            k3.Text = "진로"
            k3.Visible = True
            ' An empty 창체 sub-category defaults to "자율" before it picks the C buttons. 진로 needs
            ' only two buttons, so it hides C3 to C5.
            If 중분류창체 = "" Then
                중분류창체 = "자율"
            End If
            cPanel.Visible = True
            hPanel.Visible = False
            JPanel.Visible = False
            If 중분류창체 = "자율" Then
                C1.Visible = True
                C1.Text = "자율(자치)"
                C2.Visible = True
                C2.Text = "자율(적응)"
                C3.Visible = True
                C3.Text = "자율(행사)"
                C4.Visible = True
                C4.Text = "자율(창의주제)"
                C5.Visible = True
                C5.Text = "자율(안전)"

            ElseIf 중분류창체 = "동아리" Then
                C1.Visible = True
                C1.Text = "동아리(예술체육)"
                C2.Visible = True
                C2.Text = "동아리(학술문화)"
                C3.Visible = True
                C3.Text = "동아리(실습노작)"
                C4.Visible = True
                C4.Text = "동아리(공통)"
                C5.Visible = True
                C5.Text = "봉사"
            ElseIf 중분류창체 = "진로" Then
                C1.Visible = True
                C1.Text = "진로(자기이해)"
                C2.Visible = True
                C2.Text = "진로(탬색및설계)"
                C3.Visible = False
                C4.Visible = False
                C5.Visible = False
            End If
        ElseIf 대분류 = "행동종합" Then
            cPanel.Visible = False
            k1.Text = "교과관련"
            k1.Visible = True
            k2.Text = "인성관련"
            k2.Visible = True
            ' An empty 행동 sub-category defaults to "행동교과". A value other than "행동교과" or "인성"
            ' leaves hPanel and JPanel as they were.
            If 중분류행동 = "" Then
                중분류행동 = "행동교과"
            End If
            If 중분류행동 = "행동교과" Then
                hPanel.Visible = True
                JPanel.Visible = False
            ElseIf 중분류행동 = "인성" Then
                JPanel.Visible = True
                hPanel.Visible = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Ends every running process named "iexplore" and waits for each one to exit before moving to
    ''' the next.
    ''' </summary>
    Private Sub CloseInternetExplorers()
        Dim p As Process
        For Each p In Process.GetProcesses
            If p.ProcessName = "iexplore" Then
                p.Kill()
                p.WaitForExit()
            End If
        Next
    End Sub

    ''' <summary>
    ''' After login, sets 스타트폼 to "홈" and shows the main form. DoEvents lets that form paint before
    ''' this one is hidden. Before login, it only shows a message.
    ''' </summary>
    Private Sub PictureBox5_Click(sender As Object, e As EventArgs)
        If 로그인여부 Then
            스타트폼 = "홈"
            Cursor = Cursors.WaitCursor
            TopMost = False
            Form_메인화면.Show()
            Application.DoEvents()
            Cursor = Cursors.Default
            Me.Visible = False
        Else
            ShowMessageBox("투게더 알리미", "로그인 중입니다.", True, "")
        End If


    End Sub

    ''' <summary>
    ''' Works the same way as PictureBox5_Click, but sets 스타트폼 to "설명서".
    ''' </summary>
    Private Sub Label6_Click(sender As Object, e As EventArgs)
        If 로그인여부 Then
            스타트폼 = "설명서"
            Cursor = Cursors.WaitCursor
            TopMost = False
            Form_메인화면.Show()
            Application.DoEvents()
            Cursor = Cursors.Default
            Me.Visible = False
        Else
            ShowMessageBox("투게더 알리미", "로그인 중입니다.", True, "")
        End If

    End Sub

    ' The MYINFO panel around the school and ID labels opens my account (password, sub-ID).
    Private Sub MYINFO_Click(sender As Object, e As EventArgs) Handles MYINFO.Click
        Form_MyInfo.Show()
    End Sub

    ''' <summary>
    ''' Also handles clicks on 내아이디라벨. The school label stays disabled only while PictureBox5_Click
    ''' runs and is enabled again afterwards.
    ''' </summary>
    Private Sub school_Click(sender As Object, e As EventArgs) Handles school.Click, 내아이디라벨.Click

        school.Enabled = False
        PictureBox5_Click(Nothing, Nothing)
        school.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs after Load has finished. It marks loading as complete and saves the ID, and the mail
    ''' address joined directly with the ID, back to the registry.
    ''' </summary>
    Private Sub Form_1Start_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        폼로드완료 = True
        WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "내예문관리아이디", 내아이디)
        WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "내메일과아이디", 내메일 & 내아이디)


    End Sub


    Private Sub Button18_Click(sender As Object, e As EventArgs) Handles Button18.Click
        Me.WindowState = FormWindowState.Minimized

    End Sub

    ''' <summary>
    ''' The shared flag WindowFormState records whether the form is maximized. Each click flips it,
    ''' along with the window state and the button font size (12 pt when restored, 8 pt when
    ''' maximized).
    ''' </summary>
    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
        If WindowFormState = True Then
            Me.WindowState = FormWindowState.Normal
            Button17.Font = New Font("굴림", 12.0F, FontStyle.Regular)
            WindowFormState = False
        Else
            Button17.Font = New Font("굴림", 8.0F, FontStyle.Regular)
            Me.WindowState = FormWindowState.Maximized
            WindowFormState = True
        End If
    End Sub

    Private Sub PictureBox7_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub Button14_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' The hover, enter and mouse-up handlers set PictureBox3 to the darker green (96,167,67). The
    ''' leave and mouse-down handlers set it to the lighter green (162,207,110).
    ''' </summary>
    Private Sub Button14_MouseHover(sender As Object, e As EventArgs)
        PictureBox3.BackColor = Drawing.Color.FromArgb(96, 167, 67)
    End Sub
    Private Sub Button14_MouseLeave(sender As Object, e As EventArgs)
        PictureBox3.BackColor = Drawing.Color.FromArgb(162, 207, 110)
    End Sub

    Private Sub Button14_MouseEnter(sender As Object, e As EventArgs)
        PictureBox3.BackColor = Drawing.Color.FromArgb(96, 167, 67)
    End Sub

    Private Sub Button14_MouseDown(sender As Object, e As MouseEventArgs)
        PictureBox3.BackColor = Drawing.Color.FromArgb(162, 207, 110)
    End Sub

    Private Sub Button14_MouseUp(sender As Object, e As MouseEventArgs)
        PictureBox3.BackColor = Drawing.Color.FromArgb(96, 167, 67)
    End Sub

    Private Sub Label32_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub Label31_Click(sender As Object, e As EventArgs)

    End Sub


    Private Sub Label30_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub Label28_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub Label27_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub Label26_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub Label25_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub Axdext5editor1_DEXT5_Event_Loaded(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' DoEvents clears pending messages before closing. ExitThread ends this thread's message loop,
    ''' and the Catch uses End to terminate the program if closing throws.
    ''' </summary>
    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Application.DoEvents()
        Try
            Me.Close()
            Application.ExitThread()
        Catch
            End
        End Try

    End Sub
    ''' <summary>
    ''' Wired to Button14.Click, and passes "E" to 저장. Button4 passes "D" instead.
    ''' </summary>
    Private Sub 저장_Click(sender As Object, e As EventArgs) Handles Button14.Click
        저장("E")
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        저장("D")
    End Sub

End Class
