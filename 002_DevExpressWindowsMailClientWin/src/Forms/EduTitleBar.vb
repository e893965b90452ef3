Namespace Forms

    ''' <summary>
    ''' Windows 창 제목표시줄(캡션) 색상 적용.
    ''' EduXtraForm = 자동 적용 / Form 직접상속 창은 수동 호출 필요.
    ''' </summary>
    Friend Module EduTitleBar

        ''' WndProc용 메시지 상수 공용화
        Public Const WM_NCACTIVATE As Integer = &H86

        '' DWMWA_CAPTION_COLOR=35, DWMWA_TEXT_COLOR=36, COLORREF = 0x00BBGGRR
        '' 교육과정 파랑 = RGB(41,128,185) → &H00B98029
        Private Declare Function DwmSetWindowAttribute Lib "dwmapi.dll" (
            ByVal hwnd As IntPtr, ByVal attr As Integer, ByRef attrValue As Integer, ByVal attrSize As Integer) As Integer

        ''' 창 제목표시줄 교육과정 파랑 + 흰글자
        Public Sub ApplyBlueCaption(f As Form)
            ApplyCaption(f, &HB98029)
        End Sub

        ''' 창 제목표시줄 지정색(COLORREF) + 흰글자
        Public Sub ApplyCaption(f As Form, captionColor As Integer)
            Try
                Dim textColor As Integer = &HFFFFFF
                ' Reading f.Handle creates the handle if needed. The returned HRESULT is ignored,
                ' so a system that rejects these attributes keeps its default caption without an
                ' exception.
                DwmSetWindowAttribute(f.Handle, 35, captionColor, 4) '' DWMWA_CAPTION_COLOR
                DwmSetWindowAttribute(f.Handle, 36, textColor, 4)    '' DWMWA_TEXT_COLOR
            Catch
            End Try
        End Sub

    End Module

    ''' <summary>
    ''' 자식 폼 기본 베이스 - 제목표시줄 색, 창 배치, 배지, 소유자 연결을 한군데서.
    ''' </summary>
    Public Class EduXtraForm
        Inherits DevExpress.XtraEditors.XtraForm

        ''' VS 디자이너 모드 플래그 - 디자이너에서도 항상 보장
        Private ReadOnly dtMode As Boolean = (ComponentModel.LicenseManager.UsageMode = ComponentModel.LicenseUsageMode.Designtime)

        ''' 비활성 시에도 제목줄을 활성 상태로 그림
        Protected Overrides Sub WndProc(ByRef m As Message)
            ' WParam 1 makes every caption repaint as active, so an inactive window keeps its
            ' caption drawn as active. This is skipped in the designer.
            If Not dtMode AndAlso m.Msg = EduTitleBar.WM_NCACTIVATE Then m.WParam = New IntPtr(1)
            MyBase.WndProc(m)
        End Sub

        ''' 제목표시줄 색(COLORREF) — 파생 창에서 바꿀 수 있음
        Protected Overridable ReadOnly Property CaptionColorRef As Integer
            Get
                Return &HB98029
            End Get
        End Property

        Protected Overrides Sub OnHandleCreated(e As System.EventArgs)
            MyBase.OnHandleCreated(e)
            If dtMode Then Return
            '' 창제목의 학년도를 현재 연도로 자동 보정
            Try
                Dim t As String = If(Me.Text, "")
                ' Only "교육과정", "EASYEDU" or "Easyedu" followed by one space and four digits is
                ' rewritten. The digits become gYear.
                Dim n As String = System.Text.RegularExpressions.Regex.Replace(t, "교육과정 \d{4}", "교육과정 " & AppSettings.gYear)
                n = System.Text.RegularExpressions.Regex.Replace(n, "EASYEDU \d{4}", "EASYEDU " & AppSettings.gYear)
                n = System.Text.RegularExpressions.Regex.Replace(n, "Easyedu \d{4}", "Easyedu " & AppSettings.gYear)
                ' Text is assigned only when a replacement happened.
                If n <> t Then Me.Text = n
                EduYearBranding.연도브랜딩_라벨(Me)
            Catch
            End Try
            ' Applied as soon as the handle exists. OnShown applies it again.
            EduTitleBar.ApplyCaption(Me, CaptionColorRef)
            Try
                '' 모든 창 표준 앱 아이콘
                Dim appIco = EduAppIcon.앱아이콘(32)
                If appIco IsNot Nothing Then Me.Icon = appIco
            Catch
            End Try
        End Sub

        ''' 창이 보인 뒤 캡션색 재적용 + 배치/배지/소유자 연결
        Protected Overrides Sub OnShown(e As System.EventArgs)
            MyBase.OnShown(e)
            If dtMode Then Return
            ' Order matters: capture, then side monitor, then the ghost-position check, with each
            ' later step returning in the modes of the earlier ones. Owner binding comes after
            ' placement.
            EduTitleBar.ApplyCaption(Me, CaptionColorRef)
            '' 화면캡처 모드 배치
            EduCapture.ApplyCaptureLayout(Me)
            '' 개발격리 — 사이드 모니터로
            EduCapture.ApplyDevSideLayout(Me)
            '' 일반실행 시 유령좌표면 작업모니터 중앙복원
            EduCapture.EnsureOnPrimaryMonitor(Me)
            '' 제목줄 신분 배지
            EduSinbunBadge.Attach(Me)
            '' 홈폼 소유로 묶음
            EduOwnerGuard.AttachToHome(Me)
            '' 버튼 포커스 점선 제거
            Try
                DevExpress.WindowsMailClient.Win.Utils.Utils.KillButtonFocusRect(Me)
            Catch
            End Try
        End Sub

        ''' 미저장 작업 여부 - 기본 False.
        Public Overridable Function 미저장있음() As Boolean
            Return False
        End Function

        ''' 저장 실행 — 프로그램 종료시 호출. True=OK / False=포기.
        Public Overridable Function 지금저장() As Boolean
            ' Returning True by default lets windows with nothing to save allow exit.
            Return True
        End Function

        ''' 저장 대상 표시 이름 — 기본은 창 제목.
        Public Overridable Function 저장이름() As String
            ' Falls back to the type name only when Text is Nothing, not when it is empty.
            Return If(Me.Text, Me.GetType().Name)
        End Function

    End Class

    ''' <summary>
    ''' 자식창의 소유자 배정 - 홈폼을 Owner로 묶어 홈폼과 함께 움직이게 함.
    ''' </summary>
    Public Module EduOwnerGuard

        ''' 모달이 아니고 소유자가 없는 창을 홈폼 소유로 묶고, 활성화될 때 맨 앞으로 가져옴.
        Public Sub AttachToHome(f As Form)
            Try
                If f Is Nothing OrElse f.IsDisposed Then Return
                '' 모달 창은 묶지 않음 — 소유자 소멸시 모달루프 문제 방지
                If f.Modal Then Return
                '' 이미 소유자 있으면 건드리지 않음
                If f.Owner IsNot Nothing Then Return
                Dim h = EduCapture.홈폼
                If h Is Nothing OrElse h.IsDisposed Then Return
                ' A form cannot own itself.
                If ReferenceEquals(h, f) Then Return
                '' 순환 방지 - 홈폼의 소유자 체인에 해당창이 있으면 묶지 않음
                Dim walk As Form = h
                ' Walks up to 16 owners of the home form. Binding a form that already owns the
                ' home form would create an ownership cycle.
                For i = 0 To 15
                    If walk Is Nothing Then Exit For
                    If ReferenceEquals(walk, f) Then Return
                    walk = walk.Owner
                Next
                f.Owner = h
                '' 활성화시 창을 맨 앞으로
                AddHandler f.Activated, Sub(sender As Object, e As EventArgs)
                                            Try
                                                Dim af = TryCast(sender, Form)
                                                If af IsNot Nothing AndAlso Not af.IsDisposed Then af.BringToFront()
                                            Catch
                                            End Try
                                        End Sub
            Catch
            End Try
        End Sub

    End Module

End Namespace
