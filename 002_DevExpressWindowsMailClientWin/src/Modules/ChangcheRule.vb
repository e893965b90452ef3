Namespace Modules

''' <summary>창의적 체험활동 영역. 없음·None·아님·해당없음은 모두 '창체가 아님'(0).</summary>
Public Enum 창체영역
    없음 = 0
    None = 0
    아님 = 0
    해당없음 = 0
    ''' <summary>영역이 정해지지 않은 창체 (창, 창체, 창의적체험활동)</summary>
    미정
    자율
    ''' <summary>동아리 (봉사 포함)</summary>
    동아리
    진로
    ''' <summary>창체 시간에 하는 기타 과목 (정보·보건·한자·독서·환경·외국어·인성·문화·안전)</summary>
    기타
    ''' <summary>입학초기적응활동</summary>
    입학초
End Enum

''' <summary>
''' 창체 칸 글자·과목 이름의 영역 판정과 표기 규칙 (시간표·교육과정·행사·시수표 공용).
''' 모드는 AppSettings.gChangcheSplit — 켜면 자·동·진으로 나눠 적고, 끄면 모두 "창"으로 적는다.
''' </summary>
Public NotInheritable Class ChangcheRule

    Public Enum 영역
        없음 = 0
        미정
        자율
        동아리
        진로
        기타
        입학초
    End Enum

    Private Shared ReadOnly 기타코드표 As New Dictionary(Of String, String) From {
        {"정", "정"}, {"정보", "정"}, {"보", "보"}, {"보건", "보"}, {"한", "한"}, {"한자", "한"},
        {"독", "독"}, {"독서", "독"}, {"환", "환"}, {"환경", "환"}, {"외", "외"}, {"외국어", "외"},
        {"인", "인"}, {"인성", "인"}, {"문", "문"}, {"문화", "문"}, {"안", "안"}, {"안전", "안"},
        {"안전한생활", "안"}, {"안전생활", "안"}
    }

    ''' <summary>기타 과목 코드 (창체 시간에 하는 과목)</summary>
    Public Shared ReadOnly 기타과목코드들 As String() = {"정", "보", "한", "독", "환", "외", "인", "문", "안"}

    ' 공백·가운뎃점을 뺀 글자. "창체(자)"·"창(자)" 같은 묶음은 괄호 안만 남긴다.
    Private Shared Function 알맹이(s As String) As String
        Dim t As String = If(s, "").Trim().Replace(" ", "").Replace("·", "").Replace("ㆍ", "")
        For Each head In {"창체(", "창("}
            If t.StartsWith(head) AndAlso t.EndsWith(")") AndAlso t.Length > head.Length + 1 Then
                Return t.Substring(head.Length, t.Length - head.Length - 1)
            End If
        Next
        Return t
    End Function

    ''' <summary>칸 글자나 과목 이름의 창체 영역. 창체가 아니면 없음.</summary>
    Public Shared Function 영역판정(subj As String) As 창체영역
        Dim t As String = 알맹이(subj)
        Select Case t
            Case "" : Return 창체영역.없음
            Case "자", "자율", "자율활동", "자치", "자율자치", "자율자치활동" : Return 창체영역.자율
            Case "동", "동아리", "동아리활동", "봉", "봉사", "봉사활동" : Return 창체영역.동아리
            Case "진", "진로", "진로활동" : Return 창체영역.진로
            Case "창", "창체", "창의적체험활동", "종", "종합", "창체종합" : Return 창체영역.미정
            Case "입", "입학초기적응", "입학초기적응활동" : Return 창체영역.입학초
        End Select
        If 기타코드표.ContainsKey(t) Then Return 창체영역.기타
        Return 창체영역.없음
    End Function

    ''' <summary>영역의 과목 코드 (자·동·진·창·입). 기타와 없음은 "" — 글자마다 다르므로.</summary>
    Public Shared Function 영역코드(area As 창체영역) As String
        Select Case area
            Case 창체영역.자율 : Return "자"
            Case 창체영역.동아리 : Return "동"
            Case 창체영역.진로 : Return "진"
            Case 창체영역.미정 : Return "창"
            Case 창체영역.입학초 : Return "입"
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>창체 총합(창 시수)에 드는 글자인가 — 영역이 있는 모든 창체 (기타·입학초 포함).</summary>
    Public Shared Function 총합포함(s As String) As Boolean
        Return 영역판정(s) <> 창체영역.없음
    End Function

    ''' <summary>기타 과목이면 그 코드, 아니면 "".</summary>
    Public Shared Function 기타과목코드(s As String) As String
        Dim code As String = Nothing
        Return If(기타코드표.TryGetValue(알맹이(s), code), code, "")
    End Function

    ''' <summary>
    ''' 이 학교 모드로 적는 칸 글자. 분리 모드면 자·동·진, 통합 모드면 "창". 미정은 "창", 입학초는 "입",
    ''' 기타 과목은 제 코드. 창체가 아니면 받은 글자를 그대로 돌려준다.
    ''' </summary>
    Public Shared Function 모드코드(s As String) As String
        Dim t As String = If(s, "").Trim()
        Dim area = 영역판정(t)
        Select Case area
            Case 창체영역.없음 : Return t
            Case 창체영역.기타 : Return 기타과목코드(t)
            Case 창체영역.자율, 창체영역.동아리, 창체영역.진로
                Return If(AppSettings.gChangcheSplit, 영역코드(area), "창")
            Case Else : Return 영역코드(area)
        End Select
    End Function

    ''' <summary>표시 이름 — 창체(자)·창체(동)·창체(진)·창체·입학초기적응·기타 과목 이름. 창체가 아니면 "".</summary>
    Public Shared Function 표시이름(s As String) As String
        Select Case 영역판정(s)
            Case 창체영역.자율 : Return "창체(자)"
            Case 창체영역.동아리 : Return "창체(동)"
            Case 창체영역.진로 : Return "창체(진)"
            Case 창체영역.미정 : Return "창체"
            Case 창체영역.입학초 : Return "입학초기적응"
            Case 창체영역.기타 : Return CurriculumSampleMigrator.GetSubjectFullName(기타과목코드(s))
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>시수 열 키 — 자·동·봉·진. 영역이 자율·동아리·진로가 아니면 "".</summary>
    Public Shared Function 영역열키(s As String) As String
        Dim t As String = 알맹이(s)
        Select Case 영역판정(t)
            Case 창체영역.자율 : Return "자"
            Case 창체영역.진로 : Return "진"
            Case 창체영역.동아리 : Return If(t.StartsWith("봉"), "봉", "동")
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>영역 이름을 지금 이름으로 (자율자치활동·동아리활동·진로활동). 그 밖은 그대로.</summary>
    Public Shared Function 영역이름정규화(s As String) As String
        Select Case 영역판정(s)
            Case 창체영역.자율 : Return "자율자치활동"
            Case 창체영역.동아리 : Return If(알맹이(s).StartsWith("봉"), If(s, "").Trim(), "동아리활동")
            Case 창체영역.진로 : Return "진로활동"
            Case Else : Return If(s, "").Trim()
        End Select
    End Function

End Class
End Namespace
