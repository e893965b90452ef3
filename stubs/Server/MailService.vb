' Stand-in for common.php, the server-side mail service (SendAuthEmail, SendFindIdEmail in Module_Main.vb).
' Mail can't be sent here, so each mail is written as a file into the outbox folder. The links in the mails
' come back here by GET: email_certify sets mb_email_certify = NOW(), reset_pwd sets a new password.
' Answers "success", or "Error@<reason>" as the callers split it.
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions

Module MailService
    Public Sub Handle(ctx As HttpListenerContext)
        If ctx.Request.HttpMethod = "GET" Then
            Dim qs = ctx.Request.QueryString
            Select Case qs("action")
                Case "email_certify" : Certify(ctx, qs("mb_id"), qs("key"))
                Case "reset_pwd" : ResetPwd(ctx, qs("mb_id"), qs("key"))
                Case Else : Reply(ctx, 400, "unknown action")
            End Select
            Return
        End If

        Dim f = FormFields(ctx)
        Dim action = Field(f, "action")
        If action <> "send_auth_email" AndAlso action <> "find_pwd" Then
            Reply(ctx, 200, "Error@unknown action")
            Return
        End If
        Dim mbId = Field(f, "mb_id"), email = Field(f, "email")
        Dim key = Convert.ToHexString(RandomNumberGenerator.GetBytes(16)).ToLowerInvariant()
        Dim keyColumn = If(action = "find_pwd", "mb_lost_certify", "mb_email_certify2")

        Using cn = OpenDb()
            Dim mbEmail = Cmd(cn, "select mb_email from g5_member_Lanlenix where mb_id = @p0", mbId).ExecuteScalar()
            If mbEmail Is Nothing Then
                Reply(ctx, 200, "Error@계정이 존재하지 않습니다.")
                Return
            End If
            If Not String.Equals(CStr(mbEmail), email, StringComparison.OrdinalIgnoreCase) Then
                Reply(ctx, 200, "Error@회원 이메일 mismatch")
                Return
            End If
            Cmd(cn, "update g5_member_Lanlenix set " & keyColumn & " = @p0 where mb_id = @p1", key, mbId).ExecuteNonQuery()
        End Using

        Dim host = If(ctx.Request.Headers("Host"), "127.0.0.1:" & Port)
        Dim link = "http://" & host & "/common.php?action=" & If(action = "find_pwd", "reset_pwd", "email_certify") &
                   "&mb_id=" & Uri.EscapeDataString(mbId) & "&key=" & key
        Dim text As String
        If action = "find_pwd" Then
            text = "Subject: [나의 예문관리] 비밀번호 재설정" & vbCrLf & vbCrLf &
                   mbId & " 님, 아래 주소를 열면 새 비밀번호가 만들어져 화면에 나옵니다." & vbCrLf & link & vbCrLf
        Else
            text = "Subject: [나의 예문관리] 이메일 인증" & vbCrLf & vbCrLf &
                   Field(f, "area") & " " & Field(f, "school_name") & " " & mbId & " 님, 아래 주소를 열면 이메일 인증이 끝납니다." & vbCrLf & link & vbCrLf
        End If
        Dim name = Now.ToString("yyyyMMdd-HHmmss-fff") & "_" & action & "_" & Regex.Replace(email, "[^A-Za-z0-9@._-]", "_") & ".eml"
        File.WriteAllText(Path.Combine(OutboxDir, name), "To: " & email & vbCrLf & "Date: " & DateTimeOffset.Now.ToString("R") & vbCrLf & text)
        Reply(ctx, 200, "success")
    End Sub

    Private Sub Certify(ctx As HttpListenerContext, mbId As String, key As String)
        Dim n As Integer
        Using cn = OpenDb()
            n = Cmd(cn, "update g5_member_Lanlenix set mb_email_certify = NOW(), mb_email_certify2 = '' " &
                        "where mb_id = @p0 and mb_email_certify2 = @p1 and @p1 <> ''", If(mbId, ""), If(key, "")).ExecuteNonQuery()
        End Using
        Page(ctx, n, "이메일 인증이 끝났습니다. 프로그램에서 로그인해 주세요.")
    End Sub

    Private Sub ResetPwd(ctx As HttpListenerContext, mbId As String, key As String)
        Dim pwd = RandomNumberGenerator.GetString("abcdefghijkmnpqrstuvwxyz23456789", 10)
        Dim n As Integer
        Using cn = OpenDb()
            n = Cmd(cn, "update g5_member_Lanlenix set mb_password = password(@p2), mb_lost_certify = '' " &
                        "where mb_id = @p0 and mb_lost_certify = @p1 and @p1 <> ''", If(mbId, ""), If(key, ""), pwd).ExecuteNonQuery()
        End Using
        Page(ctx, n, "새 비밀번호: " & pwd & " (로그인 후 바꿔 주세요.)")
    End Sub

    Public Sub Page(ctx As HttpListenerContext, changed As Integer, done As String)
        Dim msg = If(changed > 0, done, "잘못되었거나 이미 쓴 링크입니다.")
        Reply(ctx, If(changed > 0, 200, 400), "<html><meta charset=""utf-8""><body><p>" & WebUtility.HtmlEncode(msg) & "</p></body></html>",
              "text/html; charset=utf-8")
    End Sub

    Private Function Field(f As Dictionary(Of String, String), name As String) As String
        Dim v As String = Nothing
        Return If(f.TryGetValue(name, v), v, "")
    End Function

    ''' <summary>The text fields of a multipart/form-data body, as CommonPost writes them.</summary>
    Private Function FormFields(ctx As HttpListenerContext) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        Dim ct = If(ctx.Request.ContentType, "")
        Dim bi = ct.IndexOf("boundary=")
        Dim body = Encoding.UTF8.GetString(ReadBody(ctx))
        If bi < 0 Then Return d
        For Each part In body.Split("--" & ct.Substring(bi + 9).Trim(""""c))
            Dim h = part.IndexOf(vbCrLf & vbCrLf)
            If h < 0 Then Continue For
            Dim m = Regex.Match(part.Substring(0, h), "name=""([^""]*)""")
            Dim v = part.Substring(h + 4)
            If v.EndsWith(vbCrLf) Then v = v.Substring(0, v.Length - 2)
            If m.Success Then d(m.Groups(1).Value) = v
        Next
        Return d
    End Function
End Module
