Imports FarPoint.Win.Spread

Public Module EduGridEdit

    ''' <summary>그리드 셀 에디터(편집 컨트롤)의 내부 텍스트를 전체선택 시킨다.</summary>
    Public Sub SelectAllInEditor(fp As FpSpread)
        Try
            Dim ctrl As System.Windows.Forms.Control = fp.EditingControl
            ' No editing control means no cell is being edited.
            If ctrl Is Nothing Then Return

            ' 1) WinForms 표준 텍스트박스 -> TextBoxBase로 캐스팅 가능
            Dim tb = TryCast(ctrl, System.Windows.Forms.TextBoxBase)
            If tb IsNot Nothing Then
                tb.SelectAll()
                Return
            End If

            ' 2) FarPoint 커스텀 에디터(FpDateTime 등) 대비: SelectAll 메서드 지원 시 사용
            Dim t = ctrl.GetType()
            ' Type.EmptyTypes matches only a public parameterless SelectAll, so overloads that
            ' take arguments cause no ambiguity.
            Dim mi = t.GetMethod("SelectAll", Type.EmptyTypes)
            If mi IsNot Nothing Then
                mi.Invoke(ctrl, Nothing)
                Return
            End If

            ' 3) 선택 속성 지원 시
            '    - 텍스트 길이 파악
            Dim txt = If(TryCast(TryGetProp(ctrl, "Text"), String), "")
            Dim pSelStart = t.GetProperty("SelectionStart")
            Dim pSelLen = t.GetProperty("SelectionLength")
            If pSelStart IsNot Nothing AndAlso pSelLen IsNot Nothing Then
                ' 전체 선택 시 시작점 0, 길이는 텍스트 길이
                pSelStart.SetValue(ctrl, 0, Nothing)
                ' Start is set before length. If Text could not be read, the length is 0 and
                ' nothing is selected.
                pSelLen.SetValue(ctrl, txt.Length, Nothing)
            End If

        Catch
            ' 실패해도 무시 (앱 흐름 방해 X)
        End Try
    End Sub

    Private Function TryGetProp(o As Object, name As String) As Object
        Try
            Dim pi = o.GetType().GetProperty(name)
            If pi IsNot Nothing Then Return pi.GetValue(o, Nothing)
        Catch
        End Try
        Return Nothing
    End Function

End Module
