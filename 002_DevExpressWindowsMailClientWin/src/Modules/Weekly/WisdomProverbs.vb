Namespace Modules.Weekly

    ''' <summary>
    ''' 지혜의 글 기본 세트 (학년군별). 행마다 {"글|풀이", 출처}.
    ''' 주간학습 아래칸은 "|" 앞을 첫 줄, 뒤(와 출처)를 둘째 줄로 쓴다.
    ''' </summary>
    Public Module WisdomProverbs

        Public ReadOnly 저학년 As String(,) = {
            {"천 리 길도 한 걸음부터|큰일도 작은 일부터 차근차근 시작해요", "속담"},
            {"티끌 모아 태산|작은 것도 모이면 큰 것이 돼요", "속담"},
            {"아는 길도 물어 가라|잘 아는 일도 한 번 더 살펴요", "속담"}
        }

        Public ReadOnly 중학년 As String(,) = {
            {"배움에는 끝이 없다|날마다 조금씩 배우는 사람이 자란다", ""},
            {"실수는 배움의 기회다|틀린 까닭을 알면 다음에는 맞힐 수 있다", ""},
            {"남의 말을 끝까지 듣자|잘 듣는 것이 잘 말하는 것의 시작이다", ""}
        }

        Public ReadOnly 고학년 As String(,) = {
            {"아는 것을 안다 하고 모르는 것을 모른다 하는 것이 참으로 아는 것이다|정직하게 배우는 태도", "논어"},
            {"세 사람이 길을 가면 그중에 반드시 나의 스승이 있다|누구에게서나 배울 점을 찾는다", "논어"},
            {"천 리 길도 한 걸음부터|큰일도 작은 실천에서 시작된다", "노자"}
        }

        ''' <summary>학년 2 이하 저학년, 4 이하 중학년, 그 위는 고학년 — 다른 세트와 같은 학년군.</summary>
        Public Function 학년벌(hak As Integer) As String(,)
            If hak <= 2 Then Return 저학년
            If hak <= 4 Then Return 중학년
            Return 고학년
        End Function

        ''' <summary>모든 학년군의 기본 글(0열) — 사용자가 넣은 글과 가르는 데 쓴다.</summary>
        Public Function 기본내용전부() As HashSet(Of String)
            Dim result As New HashSet(Of String)
            For Each t In {저학년, 중학년, 고학년}
                For i = 0 To t.GetLength(0) - 1
                    result.Add(t(i, 0))
                Next
            Next
            Return result
        End Function

    End Module

End Namespace
