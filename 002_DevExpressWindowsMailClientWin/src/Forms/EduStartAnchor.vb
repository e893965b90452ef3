Namespace Forms

    ''' <summary>
    ''' 자식 폼 시작위치 단일 진입점 — 작업모니터 작업영역 좌상단(+85, +115) 또는 홈폼이 알려주는 앵커 위치.
    ''' 실제 위치는 작업중 모니터(EduCapture.작업모니터) 기준 → 듀얼모니터에서 모니터별로 따라감.
    ''' </summary>
    Friend Module EduStartAnchor

        ''' 일반 Form용. TukMainForm이 소유한 자식창은 안 건드림.
        Public Sub Apply(f As Form)
            Try
                If f Is Nothing OrElse f.IsDisposed Then Return
                ' Windows owned by TukMainForm keep the position their owner gives them.
                If TypeOf f.Owner Is TukMainForm Then Return
                '' 앵커 위치 적용은 일반(복원 크기) 창에만. 최대화 상태로 열리는 건 그대로 둔다.
                If f.WindowState <> FormWindowState.Normal Then Return
                Dim wa = EduCapture.작업모니터().WorkingArea
                ' Default anchor. For example, a working area starting at (1920,0) gives
                ' (2005,115).
                Dim pos As New Point(wa.X + 85, wa.Y + 115)
                '' 앵커 소스 = 홈폼이 공급하는 실좌표 — HomeForm.시작앵커위치
                '' (홈폼이 없으면 작업모니터 기준 위치 유지)
                Try
                    Dim h = TryCast(EduCapture.홈폼, HomeForm)
                    If h IsNot Nothing AndAlso Not h.IsDisposed Then
                        Dim a = h.시작앵커위치()
                        If a.HasValue Then pos = a.Value
                    End If
                Catch
                End Try
                ' Without Manual, the form's StartPosition would override the Location set here
                ' when it is shown.
                f.StartPosition = FormStartPosition.Manual
                f.Location = pos
                '' 앵커검증용 로그 — EASYEDU_ANCHORLOG=1 환경변수 켜졌을 때만
                Try
                    ' Logging failures are swallowed so they never block placement.
                    If Environment.GetEnvironmentVariable("EASYEDU_ANCHORLOG") = "1" Then System.IO.File.AppendAllText(System.IO.Path.Combine(Application.StartupPath, "anchortest.log"), DateTime.Now.ToString("HH:mm:ss") & " " & f.GetType().Name & " → " & pos.ToString() & vbCrLf)
                Catch
                End Try
            Catch
            End Try
        End Sub

    End Module

End Namespace
