' Calls 시정표열기 and catches any exception, passing its message to EduMsg.Show with this form as
' owner, so a failure never escapes to the caller.
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

Partial Public Class SpecialRoomAssignForm
    Inherits EduXtraForm

    Private Sub ShowTimetableSafe()
        Try
            시정표열기()
        Catch ex As Exception
            EduMsg.Show(Me, "학급 시정표를 열지 못했습니다: " & ex.Message, "특별실 배정")
        End Try
    End Sub

    ''' <summary>
    ''' Same body as ShowTimetableSafe, so either method behaves identically.
    ''' </summary>
    Private Sub ShowTimetableGuarded()
        Try
            시정표열기()
        Catch ex As Exception
            EduMsg.Show(Me, "학급 시정표를 열지 못했습니다: " & ex.Message, "특별실 배정")
        End Try
    End Sub

End Class

End Namespace
