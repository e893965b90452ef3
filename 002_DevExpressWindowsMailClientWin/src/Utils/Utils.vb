Namespace Utils
''' <summary>
''' 창 꾸미기 도우미 — 머리 패널로 창 끌기, 단추 포커스 테두리 없애기.
''' </summary>
Public Module Utils

    ''' <summary>머리(header)를 잡고 끌면 창(form)이 따라 움직인다. DragMove.잡고끌기 와 같다.</summary>
    Public Sub MakeHeaderDraggable(header As Control, form As Form)
        DragMove.잡고끌기(form, header)
    End Sub

    ''' <summary>root 아래 모든 단추가 포커스를 받지 않게 해 점선 포커스 테두리를 없앤다.</summary>
    Public Sub KillButtonFocusRect(root As Control)
        If root Is Nothing Then Return
        For Each c As Control In root.Controls
            Dim sb = TryCast(c, DevExpress.XtraEditors.SimpleButton)
            If sb IsNot Nothing Then sb.AllowFocus = False
            If c.HasChildren Then KillButtonFocusRect(c)
        Next
    End Sub

End Module
End Namespace
