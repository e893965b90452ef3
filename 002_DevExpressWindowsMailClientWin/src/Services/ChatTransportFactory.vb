Imports Microsoft.Win32

Namespace Services

    ''' <summary>
    ''' 서버 URL에 따라 전송 계층 생성.
    ''' 레지스트리 HKCU\Software\LanleNix\Chat\ServerUrl 값이 있으면 그 URL, 없으면 ChatWebApi.ChatServerUrl 을 쓴다.
    ''' URL이 있으면 서버 푸시(SignalR) PushTransport, 비어 있으면 폴링 PollingTransport.
    ''' </summary>
    Public Module ChatTransportFactory

        ''' <summary>
        ''' A blank or whitespace URL selects polling. Otherwise the trimmed URL is passed to push.
        ''' </summary>
        Public Function Create() As IChatTransport
            Dim url = ResolveServerUrl()
            If url Is Nothing OrElse url.Trim() = "" Then Return New PollingTransport()
            Return New PushTransport(url.Trim())
        End Function

        ''' <summary>
        ''' A non-blank registry value wins. A missing key, a blank value or a registry error falls
        ''' back to ChatWebApi.ChatServerUrl.
        ''' </summary>
        Public Function ResolveServerUrl() As String
            Try
                Using k = Registry.CurrentUser.OpenSubKey("Software\LanleNix\Chat")
                    If k IsNot Nothing Then
                        Dim v = k.GetValue("ServerUrl")
                        If v IsNot Nothing AndAlso v.ToString().Trim() <> "" Then Return v.ToString().Trim()
                    End If
                End Using
            Catch
            End Try
            Return ChatWebApi.ChatServerUrl
        End Function
    End Module

End Namespace
