' Keeps a snapshot structure of view values and reloads the form's data, removing the header's
' loading suffix whether loading succeeds or fails and showing an error dialog on failure.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Namespace Forms
    Partial Public Class RelatedAreaMapperForm
        Inherits EduXtraForm

#Region "보기 복원용 스냅샷"
        Private Structure ViewKeep
            Public Area As String
            Public ComboSel As String
            Public ChuTop As Integer
            Public ChuTopKey As String ' 관련영역 기준 첫 화면 행키(003 화면 기준점 손실 방지)
            Public ChuLeft As Integer
            Public F1Top As Integer
            Public AddTop As Integer
        End Structure
#End Region
        Private Sub ReloadDataDeferred()
            Try
                Utils.StartupTimer.Log("055 관련영역편집", "  뒤에서 자료 데우기 끝")
                Call Me.LoadData()
                ' Runs only after LoadData returns normally; if LoadData throws, RestoreChecks is
                ' skipped and the outer Catch handles it.
                Call Me.RestoreChecks()
                Utils.StartupTimer.Log("055 관련영역편집", "── 표 채움 끝")
                Try
                    ' The inner Try swallows any failure here, so the label update cannot trigger
                    ' the error dialog after a successful load. Replace leaves the text unchanged
                    ' when the suffix is absent.
                    headerSubLabel.Text = headerSubLabel.Text.Replace("   |   자료를 불러오는 중…", "")
                Catch
                End Try
            Catch ex As Exception
                Utils.StartupTimer.Log("055 관련영역편집", "  자료 불러오기 실패: " & ex.Message)
                ' Unlike the success path, this update is unguarded and runs before the dialog
                ' appears.
                headerSubLabel.Text = headerSubLabel.Text.Replace("   |   자료를 불러오는 중…", "")
                Utils.EduMsg.Show(Me, "자료를 불러오지 못했습니다." & Environment.NewLine & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub


    End Class
End Namespace
