Namespace Modules.Jeondam

    ' ================================================================
    '  전담 요약표 계산기
    ' ----------------------------------------------------------------
    '  용어
    '    연간기준 : 864 / 880 / 986 / 986 / 1088 / 1088 (1~6학년)
    '    주 기준시수 : 연간기준 / 34
    ' ================================================================
    Public Module JeondamSummaryCalc

        ' 학년별 연간기준 배열
        Public ReadOnly YearStdHours() As Integer = {864, 880, 986, 986, 1088, 1088}

        ' 학년별 주 기준시수 = 연간기준 ÷ 34
        Public Function WeekStd(g As Integer) As Double
            If g < 1 OrElse g > 6 Then Return 0
            ' For example, grade 1 is 864/34 ≈ 25.41 and grade 5 is 1088/34 = 32.
            Return YearStdHours(g - 1) / 34.0
        End Function

        ' 초기 차이 (주 단위) = 주 기준시수 − 전담 총량 ÷ 반수
        Public Function FirstCha(g As Integer, 전담합 As Integer, 반수 As Integer) As Double
            ' With no classes or no specialist hours, the full weekly standard remains.
            If 반수 <= 0 OrElse 전담합 <= 0 Then Return WeekStd(g)
            ' For example, grade 5 with 12 specialist hours over 4 classes gives 32 − 3 = 29.
            Return WeekStd(g) - 전담합 / CDbl(반수)
        End Function

        ' 비교과담임 주(주 단위) = 비교과시수 ÷ 반수 ÷ 34
        Public Function BigyoWeek(비교과합 As Integer, 반수 As Integer) As Double
            If 반수 <= 0 OrElse 비교과합 <= 0 Then Return 0
            ' For example, 68 hours over 2 classes gives 68/2/34 = 1.
            Return 비교과합 / CDbl(반수) / 34.0
        End Function

        ' 평균 기준 요약행 색 — 빨강, 파랑, 노랑
        '   빨강 : v >= avg + 0.5
        '   파랑 : v <= avg - 0.5
        '   노랑 : 나머지
        Public Function 연평균색(v As Double, avg As Double) As Color
            ' Both ±0.5 bounds are inclusive, and red is tested first.
            If v >= avg + 0.5 Then
                Return Color.FromArgb(255, 214, 214)
            ElseIf v <= avg - 0.5 Then
                Return Color.FromArgb(214, 230, 255)
            Else
                Return Color.FromArgb(255, 250, 160)
            End If
        End Function

        ' 시수 칸(Chr(2) 구분)을 읽어 양수 시수의 합을 돌린다.
        Public Function SisuSum(sisu As String) As Integer
            Dim sum As Integer = 0
            For Each part In (If(sisu, "")).Split(Chr(2))
                Dim h As Integer = 0
                ' Unparsable, zero and negative parts add nothing.
                If Integer.TryParse(part.Trim(), h) AndAlso h > 0 Then sum += h
            Next
            Return sum
        End Function

        ' 칸들 배열에서 (학년-1)*15 + 반인덱스 위치의 시수를 읽는다. 범위 밖이면 0.
        Public Function SisuAt(칸들 As String(), g As Integer, banIdx As Integer) As Integer
            ' Each grade takes 15 slots. For example, g=2 and banIdx=3 gives 18. Only the array
            ' bounds are checked.
            Dim pos As Integer = (g - 1) * 15 + banIdx
            If 칸들 Is Nothing OrElse pos < 0 OrElse pos >= 칸들.Length Then Return 0
            Dim h As Integer = 0
            Integer.TryParse(칸들(pos).Trim(), h)
            ' Negative or unparsable values read as 0.
            Return Math.Max(0, h)
        End Function

    End Module
End Namespace
