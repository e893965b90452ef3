' Raises an already open JeondamBasicTukForm or otherwise asks 창관리.하나만열기 to open a new one, and
' shows any error to the user instead of letting it propagate.
Namespace Forms
Partial Public Class JeondamWeeklyAllocForm
    Inherits EduXtraForm

    Private Sub ActivateOrOpenBasicForm()
        Try
            For Each f As Form In Application.OpenForms
                If TypeOf f Is JeondamBasicTukForm Then
                    ' The window state is reset to Normal first so that a minimized instance
                    ' becomes visible before it is activated.
                    f.WindowState = FormWindowState.Normal : f.BringToFront() : f.Activate()
                    Return
                End If
            Next
            DevExpress.WindowsMailClient.Win.Utils.창관리.하나만열기(GetType(JeondamBasicTukForm), Function() New JeondamBasicTukForm(), Me)
        Catch ex As Exception
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(Me, "전담 기본시간표를 열지 못했습니다: " & ex.Message, "전담 주당배당")
        End Try
    End Sub

End Class
End Namespace
