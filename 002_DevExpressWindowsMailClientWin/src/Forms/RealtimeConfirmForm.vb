Namespace Forms
''' <summary>
''' 실시간 반영 3버튼 확인 창: [실시간 적용] [적용안함] [취소]
''' - 적용안함/취소 → 아무 반영도 하지 않음
''' - 실시간 적용 → 버튼 클릭 시 바로 닫히며 DialogResult=OK · 본인 비밀번호는 호출자가 확인
''' </summary>
Public Class RealtimeConfirmForm
    Inherits EduXtraForm

    Public Sub New(title As String, lead As String, detail As String, Optional applyText As String = "실시간 적용", Optional note As String = "적용안함·취소를 누르면 아무것도 반영되지 않습니다.  ‘실시간 적용’을 누르면 본인 비밀번호 확인 후 반영됩니다.")
        InitializeComponent()
        If Not String.IsNullOrEmpty(title) Then titleLabel.Text = title
        If Not String.IsNullOrEmpty(lead) Then leadLabel.Text = lead
        ' Set even when empty, so a missing detail clears the designer placeholder.
        detailLabel.Text = detail
        ' 실시간 적용 버튼 문구 커스터마이즈(기본: 실시간 적용)
        If Not String.IsNullOrEmpty(applyText) Then btnApply.Text = applyText
        noteLabel.Text = note
        Me.Text = title
    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnNoApply_Click(sender As Object, e As EventArgs) Handles btnNoApply.Click
        ' Same result as Cancel, so callers cannot tell these two buttons apart.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>3버튼 확인 → 실시간 적용(OK)이면 True</summary>
    Public Shared Function Ask(title As String, lead As String, detail As String, Optional applyText As String = "실시간 적용", Optional owner As IWin32Window = Nothing) As Boolean
        ' The note is not passed here, so the default note always shows.
        Using dlg As New RealtimeConfirmForm(title, lead, detail, applyText)
            Dim res = If(owner Is Nothing, dlg.ShowDialog(), dlg.ShowDialog(owner))
            ' Escape, the close box and both non-apply buttons all end as Cancel, so only the
            ' apply button returns True.
            Return res = DialogResult.OK
        End Using
    End Function

End Class
End Namespace
