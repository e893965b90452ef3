' Shared colours, name-prefix helpers and border helpers for the FarPoint Spread grids in this
' module. For a name without a prefix, 표시아이디 adds "전-" for display, and 이름만 removes it again when
' the value is read back. 면얹기 replaces chosen sides of a cell border and keeps the rest; the sheet
' overload checks bounds and then calls the cell overload.
Imports FarPoint.Win
Imports FarPoint.Win.Spread

Namespace Modules.Jeondam

    Public NotInheritable Class JeondamGridStyle
        ' 전담 격자 6색
        Public Shared ReadOnly 구분선색 As Color = Color.FromArgb(90, 130, 185)   ' 굵은 구분선
        Public Shared ReadOnly 크림 As Color = Color.FromArgb(255, 253, 235)   ' 배경
        Public Shared ReadOnly 회색바탕 As Color = Color.FromArgb(228, 231, 235)   ' 열번호 · 선택
        Public Shared ReadOnly 회색글 As Color = Color.FromArgb(150, 156, 164)   ' 흐린 같은 과목
        Public Shared ReadOnly 파랑글 As Color = Color.FromArgb(33, 97, 140)    ' 진한 같은 과목
        Public Shared ReadOnly 합줄바탕 As Color = Color.FromArgb(220, 233, 247)   ' 합 줄
        Private Sub New()
        End Sub

        ' 이름 앞에 "전-" 을 붙여 표시한다 — 이미 "전-"/"비-" 가 있으면 그대로, 빈 이름에는 안 붙인다
        Public Shared Function 표시아이디(ByVal 이름 As String) As String
            ' Leading and trailing spaces are trimmed first, and an existing "전-" or "비-" prefix
            ' is kept, so calling this twice does not double the prefix.
            Dim s As String = (If(이름, "")).Trim()
            If s = "" Then Return ""
            If s.StartsWith("전-") OrElse s.StartsWith("비-") Then Return s
            Return "전-" + s
        End Function

        ' "전-이민정" → "이민정", "비-홍길동" → "홍길동". "이민정" 은 그대로
        Public Shared Function 이름만(ByVal 표시값 As String) As String
            Dim s As String = (If(표시값, "")).Trim()

            ' Both prefixes are two characters long, so Substring(2) removes exactly the prefix;
            ' any other text is returned trimmed but otherwise unchanged.
            If s.StartsWith("전-") OrElse s.StartsWith("비-") Then Return s.Substring(2).Trim()
            Return s
        End Function

        Public Shared Function 굵은선() As FarPoint.Win.ComplexBorderSide
            ' A border side of width 2 in 구분선색, of the type that the 면얹기 sides take.
            Return New FarPoint.Win.ComplexBorderSide(구분선색, 2)
        End Function

        ''' <summary>칸 하나의 현재 테두리를 유지하고, 네 면 중 지정한 면만 바꿔 준다.
        ''' 지정하지 않은(Nothing) 면은 원래 테두리의 면을 그대로 쓴다</summary>
        Public Shared Sub 면얹기(ByVal cell As FarPoint.Win.Spread.Cell,
                               ByVal 왼 As FarPoint.Win.ComplexBorderSide,
                               ByVal 위 As FarPoint.Win.ComplexBorderSide,
                               ByVal 오 As FarPoint.Win.ComplexBorderSide,
                               ByVal 아래 As FarPoint.Win.ComplexBorderSide)
            Try
                If cell Is Nothing Then Return
                ' When the cell's border is not a ComplexBorder, 원본 is Nothing, and sides not
                ' given become empty instead of being copied.
                Dim 원본 As FarPoint.Win.ComplexBorder = TryCast(cell.Border, FarPoint.Win.ComplexBorder)
                Dim 없음 As FarPoint.Win.ComplexBorderSide = FarPoint.Win.ComplexBorderSide.Empty
                Dim L As FarPoint.Win.ComplexBorderSide = If(왼 IsNot Nothing, 왼, If(원본 IsNot Nothing, 원본.Left, 없음))
                Dim T As FarPoint.Win.ComplexBorderSide = If(위 IsNot Nothing, 위, If(원본 IsNot Nothing, 원본.Top, 없음))
                Dim R As FarPoint.Win.ComplexBorderSide = If(오 IsNot Nothing, 오, If(원본 IsNot Nothing, 원본.Right, 없음))
                Dim B As FarPoint.Win.ComplexBorderSide = If(아래 IsNot Nothing, 아래, If(원본 IsNot Nothing, 원본.Bottom, 없음))
                cell.Border = New FarPoint.Win.ComplexBorder(L, T, R, B)
            Catch
            End Try
        End Sub

        ''' <summary>시트에서 칸(행, 열)을 찾아 위의 면얹기를 한다</summary>
        Public Shared Sub 면얹기(ByVal s As FarPoint.Win.Spread.SheetView, ByVal r As Integer, ByVal c As Integer,
                               ByVal 왼 As FarPoint.Win.ComplexBorderSide,
                               ByVal 위 As FarPoint.Win.ComplexBorderSide,
                               ByVal 오 As FarPoint.Win.ComplexBorderSide,
                               ByVal 아래 As FarPoint.Win.ComplexBorderSide)
            Try
                ' With no sheet, or a row or column out of range, the call returns without
                ' changing anything; both overloads swallow exceptions.
                If s Is Nothing OrElse r < 0 OrElse c < 0 Then Return
                If r >= s.RowCount OrElse c >= s.ColumnCount Then Return
                면얹기(s.Cells(r, c), 왼, 위, 오, 아래)
            Catch
            End Try
        End Sub

    End Class
End Namespace
