Public Module CenterUtil

    ''' <summary>
    ''' 사용법
    ''' ' 창을 띄우기 전에 이 함수를 호출해 주세요.
    ''' CenterUtil.CenterToMain(frmEduRoom)
    ''' </summary>
    Public Sub CenterToMain(f As Form)
        Try
            '' 1. 부모창 찾기 (MDI 자식창 등 고려)
            ' 생성 시점이라 ActiveMdiChild가 null일 수 있으므로, 실행 중인 모든 폼 중 'StartForm' 타입을 찾습니다.
            Dim mainForm As Form = Nothing
            For Each frm As Form In Application.OpenForms
                If frm IsNot f AndAlso frm.[GetType]().Name = "StartForm" Then
                    mainForm = frm
                    Exit For
                End If
            Next

            If mainForm Is Nothing Then
                mainForm = f.Owner
            End If

            '' 2. 부모창이 있고 최소화 상태가 아니면 그 위치에 맞춤
            ' mainForm이 있고, f와 같지 않으면서, mainForm이 최소화 상태가 아니면
            If mainForm IsNot Nothing AndAlso mainForm IsNot f AndAlso mainForm.WindowState <> FormWindowState.Minimized Then
                ' Without Manual, the Location set below is ignored when the form is shown.
                f.StartPosition = FormStartPosition.Manual
                ' Example: main Left 100, Width 800, f Width 400 gives X = 100 + (800 - 400) \ 2 =
                ' 300. A wider f gets a negative offset and overhangs both sides equally.
                f.Location = New Point(mainForm.Left + (mainForm.Width - f.Width) \ 2, mainForm.Top + (mainForm.Height - f.Height) \ 2)
            Else
                '' 3. 부모창이 없거나 부모가 최소화 상태면(바탕화면 바로가기 등) 화면 중앙으로
                f.StartPosition = FormStartPosition.CenterScreen
            End If
        Catch
        End Try
    End Sub

End Module
