Partial Class Form_메인화면
End Class
