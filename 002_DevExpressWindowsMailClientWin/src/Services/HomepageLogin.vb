Namespace Services
    ''' <summary>
    ''' 학교 홈페이지 자동 로그인 — 서버(/api/portal/token)에서 한 번 쓰는 로그인 토큰을 받는다.
    ''' 토큰이 없으면 학교 로그인 폼에 지역·학교 약칭을 미리 넣어 연다.
    ''' </summary>
    Public NotInheritable Class HomepageLogin
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property 우리지역 As String
            Get
                Return If(AppSettings.gCity, "").Trim()
            End Get
        End Property

        ''' <summary>'○○초등학교' → '○○초'.</summary>
        Public Shared ReadOnly Property 우리학교짧게 As String
            Get
                Dim s = If(AppSettings.gSchool, "").Trim()
                If s.EndsWith("초등학교") Then s = s.Substring(0, s.Length - 3)
                Return s
            End Get
        End Property

        ''' <summary>로그인 토큰. 학교 정보가 없거나 받지 못하면 "".</summary>
        Public Shared Function 토큰받기() As String
            If 우리지역 = "" OrElse 우리학교짧게 = "" Then Return ""
            Dim r = EduApiClient.ApiJson("/api/portal/token", New With {
                .sido = 우리지역, .school = EduApiClient.FullSchool(AppSettings.gSchool), .id = AppSettings.외부아이디()})
            If Not EduApiClient.JOk(r) Then Return ""
            Return Uri.EscapeDataString(EduApiClient.JStr(r.Value, "token"))
        End Function

        ''' <summary>브라우저로 연다.</summary>
        Public Shared Sub 열기(url As String)
            Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
        End Sub

    End Class
End Namespace
