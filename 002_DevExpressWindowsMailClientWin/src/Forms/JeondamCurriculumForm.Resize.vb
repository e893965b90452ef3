Namespace Forms
Partial Public Class JeondamCurriculumForm

    ' 표 크기가 바뀌면 주 수업 열을 다시 늘려 표 폭을 채운다.
    Private Sub fpSpread_Resize(sender As Object, e As EventArgs) Handles fpSpread.Resize
        StretchMainColumn()
    End Sub

End Class
End Namespace
