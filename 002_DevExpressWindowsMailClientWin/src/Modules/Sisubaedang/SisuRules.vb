' Holds fixed rule tables and helpers for assigning annual class hours to subjects by grade. 이름맞춤
' turns spelling variants of a subject name into one key, and 어느군 and 배분제외 pass their input
' through it before comparing. 국가기준 gives per-grade minimum hours under those keys, and 국가총계 sums
' them. 교과군 groups the keys into subject clusters, and 감축금지군 returns cluster keys rather than
' subject names.
Namespace Modules.Sisubaedang
''' <summary>
''' 편제·시수 배정 규칙
''' </summary>
Public NotInheritable Class SisuRules

    ''' <summary>증감가능시수 최대 비율 (총근 별표 1 주석 ④)</summary>
    Public Const 한도비율 As Double = 0.2

    ''' <summary>
    ''' The three intensity levels are 0.05, 0.1 and 0.2, so none exceeds 한도비율.
    ''' </summary>
    Public Const 강도_보수 As Double = 0.05
    Public Const 강도_중간 As Double = 0.1
    Public Const 강도_적극 As Double = 0.2

    ''' <summary>
    ''' The private constructor stops instances from being created, so every member is used through
    ''' the class.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' 교과명 표기 이름맞춤
    ''' </summary>
    Public Shared Function 이름맞춤(교과명 As String) As String
        ' Nothing becomes an empty string, and inner spaces are removed as well, so "창의적 체험활동"
        ' matches the first case.
        Dim 입력이름 As String = If(교과명, "").Replace(" ", "").Trim()

        Select Case 입력이름
            Case "창의적체험활동", "창체", "창의적체험", "창"
                Return "창체"

            Case "학교자율시간", "학교자율", "학자시간", "학자", "융"
                Return "학교자율"

            Case "바른생활", "바생", "바"
                Return "바른생활"

            Case "슬기로운생활", "슬생", "슬"
                Return "슬기로운생활"

            Case "즐거운생활", "즐생", "즐"
                Return "즐거운생활"

            ' Unknown names come back without spaces, so "국 어" becomes "국어".
            Case Else
                Return 입력이름
        End Select
    End Function

    ''' <summary>
    ''' 국가기준 교과별 연간 표준(최소)시수
    ''' </summary>
    Public Shared Function 국가기준(학년 As Integer) As Dictionary(Of String, Integer)
        ' Keys must match 이름맞춤 output, such as "창체". Any grade outside 1 to 6 returns an empty
        ' dictionary.
        Dim d As New Dictionary(Of String, Integer)()

        Select Case 학년
            Case 1
                d("국어") = 244
                d("수학") = 120
                d("바른생활") = 68
                d("슬기로운생활") = 106
                d("즐거운생활") = 188
                d("창체") = 138

            Case 2
                d("국어") = 238
                d("수학") = 136
                d("바른생활") = 76
                d("슬기로운생활") = 118
                d("즐거운생활") = 212
                d("창체") = 100

            Case 3, 4
                d("국어") = 204
                d("사회") = 102
                d("도덕") = 34
                d("수학") = 136
                d("과학") = 102
                d("체육") = 102
                d("음악") = 68
                d("미술") = 68
                d("영어") = 68
                d("창체") = 102

            Case 5, 6
                d("국어") = 204
                d("사회") = 102
                d("도덕") = 34
                d("수학") = 136
                d("과학") = 102
                d("실과") = 68
                d("체육") = 102
                d("음악") = 68
                d("미술") = 68
                d("영어") = 102
                d("창체") = 102
        End Select

        Return d
    End Function

    Public Shared Function 국가총계(학년 As Integer) As Integer
        ' Grade 1 sums to 864 and grade 2 to 880. Together they make the 1744 that 학년군총계 returns
        ' for grades 1 and 2.
        Return 국가기준(학년).Values.Sum()
    End Function

    ''' <summary>
    ''' Returns the total for a two-grade pair, not for one grade. Grades outside 1 to 6 return 0.
    ''' </summary>
    Public Shared Function 학년군총계(학년 As Integer) As Integer
        Select Case 학년
            Case 1, 2 : Return 1744
            Case 3, 4 : Return 1972
            Case 5, 6 : Return 2176
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' 학년별 교과군 구성
    ''' </summary>
    Public Shared Function 교과군(학년 As Integer) As Dictionary(Of String, String())
        Dim g As New Dictionary(Of String, String())()

        ' Grades of 2 or less, including zero, get the lower-grade clusters. Every grade above 2,
        ' including those past 6, gets the upper clusters.
        If 학년 <= 2 Then
            g("국어") = {"국어"}
            g("수학") = {"수학"}
            g("바슬즐") = {"바른생활", "슬기로운생활", "즐거운생활"}
            g("창의적체험활동") = {"창체"}
        Else
            g("국어") = {"국어"}
            g("사회/도덕") = {"사회", "도덕"}
            g("수학") = {"수학"}
            g("과학/실과") = {"과학", "실과"}
            g("체육") = {"체육"}
            g("예술(음악/미술)") = {"음악", "미술"}
            g("영어") = {"영어"}
            g("창의적체험활동") = {"창체"}
        End If

        Return g
    End Function

    Public Shared Function 어느군(학년 As Integer, 교과명 As String) As String
        Dim 이제 As String = 이름맞춤(교과명)

        ' Returns the first cluster listing the normalized name, or "" when none does, as for
        ' "학교자율".
        For Each kv In 교과군(학년)
            If kv.Value.Contains(이제) Then
                Return kv.Key
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' 감축금지 대상 교과
    ''' </summary>
    Public Shared Function 감축금지군(학년 As Integer) As String()
        ' These are cluster keys from 교과군, so callers should compare them with 어느군 results.
        If 학년 > 2 Then
            Return {"체육", "예술(음악/미술)"}
        End If

        Return New String() {}
    End Function

    ''' <summary>
    ''' 중앙배분 계산 제외
    ''' </summary>
    Public Shared Function 배분제외(교과명 As String) As Boolean
        Dim 이제 As String = 이름맞춤(교과명)
        ' Because of normalization, variants such as "창" or "융" are also excluded.
        Return 이제 = "창체" OrElse 이제 = "학교자율"
    End Function

End Class
End Namespace
