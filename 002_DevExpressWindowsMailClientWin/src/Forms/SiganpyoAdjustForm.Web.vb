Namespace Forms
Partial Public Class SiganpyoAdjustForm

    ''' <summary>
    ''' 웹 시수 문자열('^'로 나눈 칸들)에서 시트 row행·col열(1-based, 행 4~34 × 열 6~18 차례) 값을 읽는다.
    ''' SerializeFpA가 쓴 차례 그대로 — 칸 번호 = 1 + (row-4)*13 + (col-6). 없거나 숫자가 아니면 0.
    ''' </summary>
    Private Function Read시수RowToArray(arr As String(), row As Integer, col As Integer) As Integer
        Dim idx = 1 + (row - 4) * 13 + (col - 6)
        If arr Is Nothing OrElse row < 4 OrElse col < 6 OrElse col > 18 OrElse idx >= arr.Length Then Return 0
        Return CInt(Val(If(arr(idx), "").Trim().Replace("+", "")))
    End Function

End Class
End Namespace
