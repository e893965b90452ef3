Imports Microsoft.Win32

Namespace Services
    ''' <summary>
    ''' 서버 주소·포트 설정 — EduApiClient 의 ServerUrl 과 같은 자리(HKCU\Software\EasyEdu\Main)에
    ''' 값이 있으면 그것, 없으면 코드에 적힌 기본값. (예: DbUrl, UpdateUrl, FileServerHost …)
    ''' </summary>
    Public Module ServerSettings

        Public Function Value(name As String, defaultValue As String) As String
            Try
                Using k = Registry.CurrentUser.OpenSubKey("Software\EasyEdu\Main")
                    If k IsNot Nothing Then
                        Dim v = k.GetValue(name)
                        If v IsNot Nothing AndAlso v.ToString().Trim() <> "" Then Return v.ToString().Trim()
                    End If
                End Using
            Catch
            End Try
            Return defaultValue
        End Function

        Public Function Port(name As String, defaultValue As Integer) As Integer
            Dim n As Integer
            If Integer.TryParse(Value(name, ""), n) AndAlso n > 0 Then Return n
            Return defaultValue
        End Function

    End Module
End Namespace
