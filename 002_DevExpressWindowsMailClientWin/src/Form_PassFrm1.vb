Imports System.Web.Mail
Imports System.Web

Public Class Form_PassFrm1
    Public xData As New Class_Data
    ''' <summary>
    ''' Counts sends for this form instance and rises only after the password lookup succeeds.
    ''' </summary>
    Private trys As Integer = 0
    Private Sub Label_Title_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label_Title.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then xDrag(Me.Handle)
    End Sub
    Private Sub Panel_Title_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_Title.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then xDrag(Me.Handle)
    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value stays inside its quoted SQL literal, e.g. O'Neil becomes
    ''' O''Neil.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    Private Sub Button_07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim sPass As String
        Dim xRead As Boolean

        ' The user types only the local part, since the domain is appended later, so any character
        ' outside letters, digits and . _ + - (an @, for example) is rejected.
        If TextBox7.Text = "" OrElse Trim(TextBox7.Text) Like "*[!A-Za-z0-9._+-]*" Then
            ShowMessage("알림", "메일주소를 입력하세요.", "", True)
            Exit Sub
        End If

        sPass = ""
        Dburl = "https://pass-server.example/"


        xRead = xData.ExecuteRead("Select KPASS From N_PASS_NEW Where KSIDO = '" & SqlText(시도명) & "' and KSCHOOL = '" & SqlText(학교명) & "초등학교'" _
                                     & "  And KYEAR = '" & SqlText(적용년도) & "' And KID = '" & SqlText(학반아이디) & "'")
        If xRead = True Then
            ' If several rows match, the password from the last row read is kept.
            Do While xData.ReadNext()
                sPass = DecryptData(xData.Read(0))
            Loop

            If sPass = "" Then
                ShowMessage("알림", "비밀번호가 존재하지 않습니다.", "", True)
                Exit Sub
            End If
        Else
            ShowMessage("알림", "비밀번호 조회 실패", "", True)
            Exit Sub
        End If

        trys += 1
        ' Three sends go through; the fourth click shows the message and ends the whole
        ' application.
        If trys > 3 Then
            ShowMessage("알림", trys & "번 이상 전송 할 수 없습니다.", "", True)
            End
        End If

        Me.Cursor = Cursors.WaitCursor

        Dim message As New MailMessage
        message.From = "비밀번호안내<noreply@mail.example>"

        message.To = Trim(TextBox7.Text) + "@korea.kr"
        message.Subject = "[투클 로그인] 비밀번호 안내"
        Dim str As String
        str = 학교명 & "초등학교 [" & 학반아이디 & "]  투클비밀번호 : " & sPass
        message.Body = str
        message.BodyFormat = MailFormat.Text

        ' CDO fields request SSL on port 465 with basic authentication (value 1) using the sender
        ' account.
        Dim iAuthMechanism As Integer = 1 'if basic authentication is used, assing 1 to the integer variable.'
        message.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpusessl", True)
        message.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpserverport", 465)
        message.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate", iAuthMechanism)
        message.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendusername", "noreply@mail.example")
        message.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendpassword", "YOUR_SMTP_PASSWORD")
        SmtpMail.SmtpServer = "smtp.daum.net"
        Try
            SmtpMail.Send(message)
            ShowMessage("알림", "메일 전송을 완료했습니다.", "", True)
            ' Recipient plus send date in yyyy.MM.dd form, stored in KCHANGE as a record of the
            ' last send.
            str = Trim(TextBox7.Text) + "@korea.kr" + "  " + Format(Now, "yyyy.MM.dd")

            Dim sql As String
            sql = "Update N_PASS_NEW Set KCHANGE =  '" & SqlText(str) & "' Where KSIDO = '" & SqlText(시도명) & "' and KSCHOOL = '" & SqlText(학교명) & "초등학교'" _
                     & " And KYEAR = '" & SqlText(적용년도) & "' And KID = '" & SqlText(학반아이디) & "'"
            xRead = xData.ExecuteRead(sql)

            If xRead = True Then

            Else


            End If
        Catch ex As Exception
            ShowMessage("알림", "비밀번호 전송 실패", "", True)
            Me.Cursor = Cursors.Default
            Exit Sub
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shows the school and class ID read-only, rounds the send button's corners and centers the
    ''' form on the main window.
    ''' </summary>
    Private Sub Form_Pass1(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim szValue As String

        szValue = ReadData("Software\LanlenixInfo\LanlenixTogether", "투클실행날짜", "")
        If szValue = Format(Now, "yyyy.MM.dd") Then

        Else

        End If

        TextBox1.Text = 학교명 & "초등학교 [" & 학반아이디 & "]"

        RoundUI.ApplyRound(8, Button7)
        CenterUtil.CenterToMain(Me)
    End Sub

    Private Sub Label1_Click(sender As System.Object, e As System.EventArgs) Handles Label1.Click
        ' Shows the main form again before closing this one.
        Form_Main.Visible = True
        Me.Close()
    End Sub

    Private Sub Label5_Click(sender As System.Object, e As System.EventArgs) Handles Label5.Click

    End Sub
End Class
