' Defers three form actions to a later pass of the UI message loop by queuing lambdas with
' BeginInvoke, so each one runs after the current handler returns. Only the bulk insert reports
' its exception; the other two discard theirs.
Imports DevExpress.XtraRichEdit.Layout
Imports DevExpress.XtraScheduler.Exchange
Imports DevExpress.WindowsMailClient.Win.Modules.Sijeong
Imports DevExpress.XtraLayout
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Modules


Namespace Forms
Partial Public Class SijeongForm
    Inherits EduXtraForm

    Private Sub RunVerifyAndClose()
        ' 다음 UI 루프에서 실행
        Me.BeginInvoke(CType(Sub()
                                 ' The empty Catch swallows any exception from 검증로그, so the form
                                 ' still closes when it fails.
                                 Try
                                     검증로그()
                                 Catch
                                 End Try
                                 Me.Close()
                             End Sub, MethodInvoker))

    End Sub

    Private Sub FixFirstPeriodTime()
        ' 다음 UI 루프에서 실행
        Me.BeginInvoke(CType(Sub()
                                 ' Any exception here is ignored, including one raised while
                                 ' reading _줄(0).
                                 Try
                                     시각고치기(_줄(0), "1교시")
                                 Catch
                                 End Try
                             End Sub, MethodInvoker))

    End Sub

    Private Sub BulkInsertAll()
        ' 다음 UI 루프에서 실행
        Me.BeginInvoke(CType(Sub()
                                 ' A failure inside 한꺼번에넣기 ends the queued call and is shown
                                 ' to the user in a message box.
                                 Try
                                     한꺼번에넣기(True)
                                 Catch ex As Exception
                                     ' Passing Me as owner keeps the box above this form, and the
                                     ' form's caption becomes its title.
                                     MessageBox.Show(Me, ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                 End Try
                             End Sub, MethodInvoker))

    End Sub

End Class
End Namespace
