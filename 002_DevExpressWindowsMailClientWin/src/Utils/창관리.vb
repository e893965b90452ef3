Imports System.Windows.Forms

Namespace Utils
Public Module 창관리

    Public Enum 갈래
        자유        ' 수시로 여는 창 - 안 건드림
        학년초설정   ' 학년초에 연다 - 창 1개만
        전담        ' 전담시간표 창 - 창 2개만
    End Enum

    ' 학년초설정 - 학년초에 여는 창들
    Private ReadOnly 학년초창 As Type() = {
        GetType(DevExpress.WindowsMailClient.Win.Forms.HaksaForm),
        GetType(DevExpress.WindowsMailClient.Win.Forms.GonghyuForm),
        GetType(DevExpress.WindowsMailClient.Win.Forms.SiganpyoAdjustForm),
        GetType(DevExpress.WindowsMailClient.Win.Forms.RelatedAreaForm),
        GetType(DevExpress.WindowsMailClient.Win.Forms.HangsaAllForm),
        GetType(DevExpress.WindowsMailClient.Win.Forms.GradePromiseForm),
        GetType(DevExpress.WindowsMailClient.Win.Forms.SchoolShareForm),
        GetType(DevExpress.WindowsMailClient.Win.Forms.DeptInputForm),
        GetType(DevExpress.WindowsMailClient.Win.Forms.TextbookSelectForm)
    }

    ' 전담 - 전담시간표 쪽 창
    Private ReadOnly 전담창 As Type() = {
        GetType(DevExpress.WindowsMailClient.Win.Forms.SchoolClassForm),
        GetType(DevExpress.WindowsMailClient.Win.Forms.SpecialRoomForm),
        GetType(DevExpress.WindowsMailClient.Win.Forms.BigyoHangsaForm),
        GetType(DevExpress.WindowsMailClient.Win.Forms.JeondamTeacherPoolForm),
        GetType(DevExpress.WindowsMailClient.Win.Forms.JeondamWeeklyAllocForm),
        GetType(DevExpress.WindowsMailClient.Win.Forms.JeondamBasicTukForm),
        GetType(DevExpress.WindowsMailClient.Win.Forms.JeondamYearTimetableForm),
        GetType(DevExpress.WindowsMailClient.Win.Forms.SpecialRoomAssignForm),
        GetType(DevExpress.WindowsMailClient.Win.Forms.BogyeolForm),
        GetType(DevExpress.WindowsMailClient.Win.Forms.JeondamCurriculumForm),
        GetType(DevExpress.WindowsMailClient.Win.Forms.JeondamPlanCheckForm)
    }

    ''' <summary>
    ''' Matches the exact runtime type only, so a subclass of a listed form counts as 자유. 전담 is
    ''' checked first, so a type in both lists would count as 전담. Nothing gives 자유.
    ''' </summary>
    Public Function 갈래알아내기(ByVal t As Type) As 갈래
        If t Is Nothing Then Return 갈래.자유
        For Each a In 전담창
            If t Is a Then Return 갈래.전담
        Next
        For Each a In 학년초창
            If t Is a Then Return 갈래.학년초설정
        Next
        Return 갈래.자유
    End Function

    Private Function 한도(ByVal g As 갈래) As Integer
        Select Case g
            Case 갈래.전담 : Return 2
            Case 갈래.학년초설정 : Return 1
            Case Else : Return Integer.MaxValue   ' 자유 - 제한 없음
        End Select
    End Function

    ' 추적 중인 창 목록 - 여는 순서대로 (자유 창은 빼고)
    Private ReadOnly 연순서 As New List(Of Form)

    ' 같은 종류 창을 하나로 모으기 - 이미 열려 있으면 앞으로, 없을 때만 새로 만든다.
    '   형    : 그 종류(대표 형식)
    '   만들기: 실제로 창을 만드는 함수 (형식 Func(Of Form))
    '   owner : 있으면 새로 만든 창의 Owner 로 붙인다
    Public Function 하나만열기(형 As Type, 만들기 As Func(Of Form), Optional owner As Form = Nothing) As Form
        ' If enumerating OpenForms throws, the search is dropped and a new window is built. A
        ' match is returned even when showing or activating it fails.
        Try
            For Each f As Form In Application.OpenForms
                If f Is Nothing OrElse f.IsDisposed Then Continue For
                If f.GetType() Is 형 Then
                    Try
                        If Not f.Visible Then f.Show()
                        If f.WindowState = FormWindowState.Minimized Then f.WindowState = FormWindowState.Normal
                        f.BringToFront()
                        f.Activate()
                    Catch
                    End Try
                    Return f
                End If
            Next
        Catch
        End Try
        ' 자리비우기 uses the built window's own type, not 형. 형 is only the lookup key, and only this
        ' path frees slots. Errors reach the caller, and a built window that is not shown is disposed.
        Dim 새창 As Form = Nothing
        Try
            새창 = 만들기()
            ' A factory that returns Nothing closes no old window.
            If 새창 Is Nothing Then Return Nothing
            자리비우기(새창.GetType())
            If owner IsNot Nothing Then 새창.Owner = owner
            새창.Show()
            등록(새창)
        Catch
            If 새창 IsNot Nothing AndAlso Not 새창.IsDisposed AndAlso Not 새창.Visible Then 새창.Dispose()
            Throw
        End Try
        Return 새창
    End Function

    ' 창 등록 - 자유 창은 등록하지 않는다.
    Public Sub 등록(ByVal f As Form)
        If f Is Nothing OrElse f.IsDisposed Then Return
        If 갈래알아내기(f.GetType()) = 갈래.자유 Then Return
        ' Re-registering moves the window to the end so it counts as newest. The FormClosed
        ' handler is attached only once, so removal never runs twice.
        If 연순서.Contains(f) Then
            연순서.Remove(f)
            연순서.Add(f)              ' 다시 연 창은 젤 뒤로 (가장 최근)
        Else
            연순서.Add(f)
            ' 창이 스스로 닫아도 목록에서 빠지게
            AddHandler f.FormClosed, Sub(s As Object, e As FormClosedEventArgs)
                                         Try
                                             연순서.Remove(DirectCast(s, Form))
                                         Catch
                                         End Try
                                     End Sub
        End If
    End Sub

    ' 새 창을 열기 직전에, 같은 갈래 창에게 자리를 물려준다.  한도-1 개를 남긴다.
    Public Sub 자리비우기(ByVal 새창형 As Type)
        Dim g = 갈래알아내기(새창형)
        If g = 갈래.자유 Then Return                 ' 자유 창은 건드리지 않음
        ' This is the number kept, not the number closed. The new window brings the count back to
        ' the limit. For 전담 with 3 open, the two oldest close and 1 stays.
        Dim 지워야할수 = 한도(g) - 1
        Dim 안 = 살아있는창(g)
        Dim i = 0
        ' The loop also ends when every remaining window has cancelled its close, so more than the
        ' limit can stay open.
        While 안.Count > 지워야할수 AndAlso i < 안.Count
            ' 가장 오래 연 창부터.  닫기가 취소되면 그 창은 두고 다음 창으로
            Dim 구창 As Form = 안(i)
            Try
                구창.Close()
            Catch
            End Try
            ' A modeless form is disposed by Close unless FormClosing cancels it, so IsDisposed
            ' tells whether the close happened.
            If 구창.IsDisposed Then
                안.RemoveAt(i)        ' 닫혔다
            Else
                i += 1                ' 취소됨 - 다음 창으로
            End If
        End While
        연순서.RemoveAll(Function(f) f Is Nothing OrElse f.IsDisposed)
    End Sub

    ' 살아있는 창들 - 같은 갈래, 여는 순서대로 (가장 오래된 창부터)
    Private Function 살아있는창(ByVal g As 갈래) As List(Of Form)
        연순서.RemoveAll(Function(f) f Is Nothing OrElse f.IsDisposed)
        Return 연순서.Where(Function(f) 갈래알아내기(f.GetType()) = g).ToList()
    End Function

    ' 앞으로 가져오기 예약 - 바로 한 번 앞으로 가져오고, 0.2초마다 몇 번 더 시도한다.
    '   다른 창이 앞에 있거나, 모달 창이 떠 있거나, 창이 안 보이면 멈춘다.
    Private 앞으로타이머 As Timer = Nothing   ' 돌고 있는 타이머는 하나뿐(새로 예약하면 이전 타이머는 끈다)

    Public Sub 앞으로예약(ByVal f As Form)
        Try
            If 앞으로타이머 IsNot Nothing Then
                앞으로타이머.Stop()
                앞으로타이머.Dispose()
                앞으로타이머 = Nothing
            End If
        Catch
        End Try
        앞으로(f)                         ' 일단 바로 한 번
        If f Is Nothing Then Return
        Try
            ' 남은 is decremented before the check, so ticks 1 to 11 retry and tick 12 stops: 11
            ' retries over about 2.4 s.
            Dim 남은 As Integer = 12    ' 남은 횟수
            Dim tm As New Timer With {
                .Interval = 200
            }
            AddHandler tm.Tick, Sub()
                                    남은 -= 1
                                    If Not (남은 > 0 AndAlso Not f.IsDisposed) OrElse Not f.Visible Then
                                        그만(tm)
                                    Else
                                        Dim active As Form = Form.ActiveForm
                                        ' An active window owned by f still counts as f being in
                                        ' front. The Modal check below is reached only for f
                                        ' itself or its owned window.
                                        If active IsNot Nothing AndAlso active IsNot f AndAlso active.Owner IsNot f Then
                                            그만(tm)         ' 다른 창이 앞에 있으면 멈춤
                                        ElseIf active IsNot Nothing AndAlso active.Modal Then
                                            그만(tm)         ' 모달 창이 떠 있으면 멈춤
                                        Else
                                            앞으로(f)
                                        End If
                                    End If
                                End Sub
            앞으로타이머 = tm
            ' This is a Windows Forms timer, so Tick runs on the UI thread and may touch the form
            ' directly.
            tm.Start()
        Catch
        End Try
    End Sub

    ' 타이머를 멈춘다.  필드가 이 타이머일 때만 필드를 비운다.
    Private Sub 그만(ByVal t As Timer)
        Try
            t.Stop()
            t.Dispose()
        Catch
        End Try
        If ReferenceEquals(앞으로타이머, t) Then 앞으로타이머 = Nothing    ' 이미 새 타이머로 바뀌었으면 건드리지 않는다
    End Sub

    ' 창을 앞으로 (최소화 풀고)
    Public Sub 앞으로(ByVal f As Form)
        If f Is Nothing OrElse f.IsDisposed Then Return
        Try
            ' The window is restored from minimized first, because bringing a minimized window to
            ' the front does not show it.
            If f.WindowState = FormWindowState.Minimized Then f.WindowState = FormWindowState.Normal
            If Not f.Visible Then f.Show()
            f.BringToFront()
            f.Activate()
        Catch
        End Try
    End Sub

End Module
End Namespace
