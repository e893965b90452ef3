' Reloads school days and reselects the current grade while isLoading is set, showing any
' exception's message in an error box.
Namespace Forms
Partial Public Class SiganpyoAdjustForm
    Inherits EduXtraForm

    Private Sub ReloadGradeView()

        Try
            isLoading = True

            LoadSchoolDays()

            SelectGrade(currentGrade, False)


        Catch ex As Exception
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(Me, ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Reset in Finally so a failed reload never leaves isLoading set.
            isLoading = False
        End Try


    End Sub
End Class
End Namespace
