Namespace Services

''' <summary>관리자 자료 상태 — /api/edu/admin/diag 응답. Hub는 칸 합칠 때 이 숫자를 '이것만' 본다(전체 재조회 X).</summary>
Public Class DiagResult
    Public Property TbHak As Integer                  '학생(classroom 매핑)
    Public Property TbGong As Integer                 '공문
    Public Property KKan As Integer                   '칸(버전)
    ''' <summary>
    ''' Both lists start empty rather than Nothing, so readers can iterate without a null check.
    ''' </summary>
    Public Property Haksa As New List(Of String())    'Hub가 쓰는 학사일정만
    Public Property Gong As New List(Of String())     'Hub가 쓰는 기본공통 칸 · [0]=칸코드, [1]=이름
End Class

End Namespace
