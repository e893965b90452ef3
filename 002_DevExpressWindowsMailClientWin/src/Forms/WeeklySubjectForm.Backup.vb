' Runs the form's backup action by calling the database backup and reporting the outcome in a
' message box, and releases the form's designer components on disposal.
Imports DevExpress.XtraEditors
Imports Connector3
Imports System.Data.SQLite
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraScheduler
Imports GrapeCity.Spreadsheet
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports DevExpress.XtraRichEdit.Fields

Namespace Forms
Partial Public Class WeeklySubjectForm
    Inherits EduXtraForm

#Region " 백업 클릭 이벤트 "
    '백업 클릭 이벤트
    Private Sub OnContextBackup(sender As Object, e As EventArgs)
        Try
            Dim strTarget As String = EasyEduDb.BackupDatabase()
            ' An empty string from the backup call counts as failure; any other value is shown to
            ' the user as the backup target.
            If strTarget <> "" Then
                EduMsg.Show("자료를 백업했습니다." & vbCrLf & strTarget, "자료 백업", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

            Else
                EduMsg.Show("백업에 실패했습니다.", "자료 백업", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            EduMsg.Show("백업 오류: " & ex.Message, "자료 백업", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Components are released only on an explicit dispose, but the base class is called in
        ' every case.
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
