Option Strict On

''' <summary>
''' Single source of truth for 적용가능과목 lists and subject codes shared across screens.
''' </summary>
Public Module SubjectCatalog

    Private ReadOnly 창체세분 As String() = {"창체(자)", "창체(동)", "창체(진)"}
    Private ReadOnly 통합세분 As String() = {"통합(바)", "통합(슬)", "통합(즐)"}

    ''' <summary>
    ''' 학년에 적용가능한 과목 목록 (itemsource용)
    ''' </summary>
    Public Function 적용과목목록(grade As Integer,
                            Optional includeBlank As Boolean = True,
                            Optional includeEventDay As Boolean = True) As String()
        ' Order is fixed: optional blank, the three 창체 parts, the grade's subjects, then the
        ' event days. Lists filled from this array show them in that order.
        Dim lst As New List(Of String)
        If includeBlank Then lst.Add("")
        lst.AddRange(창체세분)
        ' Grade is not range-checked here. 0 or a negative number gets the grade 1–2 list, and
        ' 7 or more gets the grade 5–6 list.
        If grade <= 2 Then
            lst.AddRange(New String() {"국어", "수학"})
            lst.AddRange(통합세분)
        ElseIf grade <= 4 Then
            lst.AddRange(New String() {"국어", "사회", "도덕", "수학", "과학",
                                       "체육", "음악", "미술", "영어"})
        Else
            lst.AddRange(New String() {"국어", "사회", "도덕", "수학", "과학",
                                       "실과", "체육", "음악", "미술", "영어"})
        End If
        If includeEventDay Then
            lst.Add("행사일")
            lst.Add("학자")
        End If
        Return lst.ToArray()
    End Function

    ''' <summary>
    ''' 그 학년에 적절한 과목인가?
    ''' </summary>
    Public Function 그학년과목인가(과목 As String, grade As Integer) As Boolean
        Dim name As String = If(과목, "").Trim()
        If name = "" Then Return True

        ' Outside grades 1–6 there is no rule to apply, so every subject passes.
        If grade < 1 OrElse grade > 6 Then Return True

        Dim 적용목록() As String = 적용과목목록(grade, includeBlank:=False, includeEventDay:=False)
        If 적용목록.Contains(name) Then Return True

        ' 통합/창체 같은 그룹은 학년에 무관하게 통과
        Select Case name
            ' These group names pass in every grade, so 바른생활 is accepted in grade 6 as well.
            Case "창체", "통합", "바른생활", "슬기로운생활", "즐거운생활", "학자", "학교자율", "행사일"
                Return True
        End Select

        ' 코드로 변환 후 확인
        Dim code As String = NameToCode(name)
        ' Aliases match through their code. 슬생 becomes 슬 and matches 통합(슬) only in grades 1–2.
        ' Unlisted names match on their first character, so 과학실험 passes from grade 3 on.
        If code <> "" AndAlso 적용목록.Any(Function(x) NameToCode(x) = code) Then Return True

        Return False
    End Function

    ''' <summary>
    ''' 과목 이름 → 앱 전체 공용 1글자 코드로 정규화 변환.
    ''' </summary>
    Public Function NameToCode(name As String) As String
        ' The mapping is many-to-one. 통합(바), 바른생활 and 바생 all give 바.
        Dim n As String = If(name, "").Trim()
        Select Case n
            ' 창체 세분 (창체(자)/(동)/(진)) → 자/동/진
            Case "창체(자)", "창(자)"
                Return "자"
            Case "창체(동)", "창(동)"
                Return "동"
            Case "창체(진)", "창(진)"
                Return "진"

            ' 통합(바/슬/즐) → 바/슬/즐
            Case "통합(바)"
                Return "바"
            Case "통합(슬)"
                Return "슬"
            Case "통합(즐)"
                Return "즐"

            ' 창체 일반/종합
            Case "창체", "창의적체험활동"
                Return "창"
            Case "창체종합", "창체(종합)"
                Return "종"

            ' 통합교과 일반
            Case "통합", "통합교과"
                Return "통"

            ' 교과
            Case "국어" : Return "국"
            Case "사회" : Return "사"
            Case "도덕" : Return "도"
            Case "수학" : Return "수"
            Case "과학" : Return "과"
            Case "실과" : Return "실"
            Case "체육" : Return "체"
            Case "음악" : Return "음"
            Case "미술" : Return "미"
            Case "영어" : Return "영"

            ' 통합교과 이름 (바른생활/슬기로운생활/즐거운생활)
            Case "바른생활", "바생" : Return "바"
            Case "슬기로운생활", "슬생" : Return "슬"
            Case "즐거운생활", "즐생" : Return "즐"

            ' 학교자율
            Case "학자", "학교자율", "학교자율시간" : Return "학"

            ' 입학초기적응
            Case "입학초기적응", "입학초기적응활동" : Return "입"

            ' 빈 문자열
            Case "" : Return ""

            ' 그 외 - 첫 글자
            Case Else
                ' Only reached with at least one character, because the empty case above
                ' returns first. Unlisted names collapse to their first character, so 과학실험 and
                ' 과자 both give 과.
                Return n.Substring(0, 1)
        End Select
    End Function

    ''' <summary>
    ''' NameToCode 의 역방향. 1글자 코드 또는 비표준 약식 코드(창, 입, 학 등)를
    ''' 표시용 풀 이름으로 변환한다.
    ''' 모르는 코드는 입력 문자열을 그대로 반환.
    ''' </summary>
    Public Function SubName(code As String) As String
        ' This is not an exact inverse of NameToCode. 바른생활 → 바 → 통합(바), and unknown codes come
        ' back trimmed.
        Dim c As String = If(code, "").Trim()
        Select Case c
            Case "자" : Return "창체(자)"
            Case "동" : Return "창체(동)"
            Case "진" : Return "창체(진)"

            Case "종" : Return "창체종합"
            Case "창" : Return "창체"

            Case "입" : Return "입학초기적응"

            Case "통" : Return "통합"
            Case "바" : Return "통합(바)"
            Case "슬" : Return "통합(슬)"
            Case "즐" : Return "통합(즐)"

            Case "국" : Return "국어"
            Case "사" : Return "사회"
            Case "도" : Return "도덕"
            Case "수" : Return "수학"
            Case "과" : Return "과학"
            Case "실" : Return "실과"
            Case "체" : Return "체육"
            Case "음" : Return "음악"
            Case "미" : Return "미술"
            Case "영" : Return "영어"

            Case "학" : Return "학교자율"

            Case Else : Return c  ' 모르는 코드는 원본 반환
        End Select
    End Function

    Public Function IsChangche(name As String) As Boolean
        Dim n As String = If(name, "").Trim()
        ' The prefix test accepts any 창체… or 창의적… name, even one not in the table. 입학초기적응 (입)
        ' is also counted as 창체 here.
        If n.StartsWith("창체") OrElse n.StartsWith("창의적") Then Return True
        Dim c As String = NameToCode(n)
        ' Through the first-character fallback, any unlisted name starting with 창, 종, 자, 동, 진
        ' or 입 also counts.
        Return c = "창" OrElse c = "종" OrElse c = "자" OrElse c = "동" OrElse c = "진" OrElse c = "입"
    End Function

    Public Function IsTonghap(name As String) As Boolean
        Dim n As String = If(name, "").Trim()
        If n.StartsWith("통합") Then Return True
        Dim c As String = NameToCode(n)
        ' Through the first-character fallback, any unlisted name starting with 통, 바, 슬 or 즐
        ' also counts.
        Return c = "통" OrElse c = "바" OrElse c = "슬" OrElse c = "즐"
    End Function

    ''' <summary>
    ''' 과목이 처음 적용되는 학년(1~6)을 찾는다.
    ''' null/빈문자열/매칭없음 → 0 반환.
    ''' </summary>
    Public Function 과목시작학년(과목 As String) As Integer
        Dim name As String = If(과목, "").Trim()
        If name = "" Then Return 0
        For g As Integer = 1 To 6
            ' Exact names only, with no code fallback. 창체(자) gives 1, 영어 gives 3 and 실과 gives
            ' 5, while 바른생활 and 행사일 give 0.
            If 적용과목목록(g, includeBlank:=False, includeEventDay:=False).Contains(name) Then
                Return g
            End If
        Next
        Return 0
    End Function

End Module
