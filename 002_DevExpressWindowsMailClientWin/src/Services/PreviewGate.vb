Imports System

Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Services
Public Module PreviewGate
    ' 아직 검증 중인 기능의 문지기.
    '   테스트 환경(환경변수, 본사, "테스트" 학교)에서는 바로 열리고,
    '   그 밖에서는 안내창을 띄우고 막는다.
    Public Function 테스트환경() As Boolean
        Try
            ' FORCE_RELEASE is checked first and overrides every other test.
            If Environment.GetEnvironmentVariable("LANLENIX_FORCE_RELEASE") = "1" Then Return False
            If Environment.GetEnvironmentVariable("LANLENIX_PREVIEW") = "1" Then Return True
            If AppSettings.IsHQ() Then Return True
            Dim school = (If(AppSettings.gSchool, "")).Trim()
            If school.StartsWith("테스트") Then Return True
        Catch
        End Try
        ' Any exception counts as a release environment, so the feature stays blocked.
        Return False
    End Function

    ' 막아야 하면 안내창을 띄우고 True
    Public Function 준비중(ByVal 기능 As String) As Boolean
        ' False means the feature may open.
        If 테스트환경() Then Return False
        Try
            EduMsg.Show(기능 & 조사은는(기능) & " 지금 검증 중이라 다음 업데이트에서 열립니다." & vbCrLf & "조금만 기다려 주세요.",
                        "업데이트 예정", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Catch
        End Try
        Return True
    End Function

    ' 마지막 글자에 받침이 있으면 "은", 없으면 "는"
    Private Function 조사은는(ByVal 단어 As String) As String
        Try
            If String.IsNullOrEmpty(단어) Then Return "은(는)"
            Dim code As Integer = AscW(단어(단어.Length - 1))
            ' In Hangul syllables, (code − &HAC00) Mod 28 is the final consonant, and 0 means
            ' none. 표 gives 0, so "시간표는". Non-Hangul endings get "은(는)".
            If code >= &HAC00 AndAlso code <= &HD7A3 Then Return If((code - &HAC00) Mod 28 <> 0, "은", "는")
        Catch
        End Try
        Return "은(는)"
    End Function
End Module

End Namespace
