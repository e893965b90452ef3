Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules

    ''' <summary>
    ''' 범교과학습주제 기준 — 학교 계획 영역과 올해 배정을 기준 주제별로 묶어 검증한다.
    ''' 경기 전용 항목은 경기전용 표시로 구분한다.
    ''' 기준은 영역명을 키워드로 접어 매칭한다(여러 영역 → 기준 1개).
    ''' </summary>
    Public NotInheritable Class 범교과기준

        ''' <summary>
        ''' Only shared members are used, so instances are not created.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>한 범교과 주제 기준</summary>
        Public Class 항목
            Public Sub New(g As String, n As String, si As Integer, gw As Integer, hoe As String, ui As Boolean, ParamArray kw As String())
                갈래 = g : 이름 = n : 기준시수 = si : 권장시수 = gw : 횟수글 = hoe : 의무 = ui : 키워드 = kw
            End Sub
            Public 갈래 As String
            Public 이름 As String
            Public 기준시수 As Integer   ' 기준 시간, 없으면 0
            Public 권장시수 As Integer   ' 권장 시수(기준시수보다 크면 함께 표시), 없으면 0
            Public 횟수글 As String      ' '연 1회 이상'/'연 2회 이상' 등, 시수가 없을 때
            Public 의무 As Boolean        ' 편성 의무 항목인가
            Public 경기전용 As Boolean = False ' 경기 전용 항목
            Public 키워드 As String()
            ' 기준의 '시간' — 시수 → 권장시수 → 횟수 → 편성의무/권장 순으로 하나만 노출
            Public ReadOnly Property 기준글 As String
                Get
                    ' For example, 15 and 20 give "15시간 (20 권장)", and 11 and 0 give "11시간".
                    If 기준시수 > 0 Then Return 기준시수 & "시간" & If(권장시수 > 기준시수, String.Format(" ({0} 권장)", 권장시수), "")
                    ' For example, 0 and 10 give "10시간 이상 권장".
                    If 권장시수 > 0 Then Return 권장시수 & "시간 이상 권장"
                    If 횟수글 <> "" Then Return 횟수글
                    Return If(의무, "편성 의무", "편성 권장")
                End Get
            End Property
        End Class

        ''' <summary>한 기준 주제에 매핑·배정된 영역들과 계획·배정 시수의 합</summary>
        Public Class 판정줄
            Public 항목 As 항목
            Public 영역들 As New List(Of String)   ' 이 기준에 묶인 영역(계획과 배정의 합집합)
            Public 계획합 As Integer        ' 학교의 계획 시수
            Public 배정합 As Integer        ' 올해 실제 배정 시수
        End Class

        ''' <summary>검증 전체 결과</summary>
        Public Class 검증결과
            Public 줄들 As New List(Of 판정줄)            ' 기준 목록 순서의 판정줄
            Public 기준외영역 As New List(Of String)    ' 계획 영역 중 기준에 매핑되지 못한 영역
        End Class

        ''' <summary>
        ''' 범교과기준 검증 — 계획(매핑 마스터)과 올해 배정을 기준 주제별로 묶어 한 줄씩 낸다.
        ''' </summary>
        Public Shared Function 검증(thak As Integer, Optional 연도 As String = "") As 검증결과
            Dim kq As New 검증결과

            ' 1) 기준 항목별 판정줄을 먼저 준비 — 목록 순서 유지
            Dim 줄맵 As New Dictionary(Of 항목, 판정줄)
            For Each 기준항목 In 목록
                Dim j As New 판정줄 With {.항목 = 기준항목}
                줄맵(기준항목) = j
                kq.줄들.Add(j)
            Next

            ' 2) 계획(매핑 마스터) — 기준에 매핑된 영역은 줄에 담고, 매핑 안 된 영역은 기준외영역으로.
            Dim 계획 = RelatedAreaService.GetMasterList(thak)
            Dim 계획영역들 As New HashSet(Of String)(StringComparer.Ordinal)
            If 계획 IsNot Nothing Then
                For Each row As DataRow In 계획.Rows
                    Dim 영역 = If(row("영역명") Is DBNull.Value, "", row("영역명").ToString.Trim)
                    If 영역 = "" Then Continue For
                    계획영역들.Add(영역)               ' 계획에 있던 모든 영역(매핑 여부와 무관)
                    ' A blank or non-numeric hour count adds 0 to the planned total.
                    Dim n As Integer = 0 : Integer.TryParse(If(row("시수") Is DBNull.Value, "", row("시수").ToString.Trim), n)
                    Dim 기준 = 접기(영역)
                    ' Duplicate planned rows are each added and summed.
                    If 기준 Is Nothing Then
                        kq.기준외영역.Add(영역)
                    Else
                        줄맵(기준).영역들.Add(영역)
                        줄맵(기준).계획합 += n
                    End If
                Next
            End If

            ' 3) 배정(올해 실제) — 영역별 배정 건수를 기준별로 더한다.
            Dim 배정맵 = RelatedAreaService.GetAllMappedCountsUnified(thak, 연도)
            If 배정맵 IsNot Nothing Then
                For Each kv In 배정맵
                    Dim 기준 = 접기(kv.Key)
                    ' Assigned areas that match no standard are dropped. Only planned areas go to
                    ' 기준외영역.
                    If 기준 IsNot Nothing Then
                        줄맵(기준).배정합 += kv.Value.Total
                        ' 계획에 없던 영역이면 배정 쪽에서라도 줄에 올린다.
                        ' 단, 계획 쪽에 같은 영역이 이미 있으면 건너뛰어 같은 영역이 두 번 들어가지 않게 한다.
                        If Not 줄맵(기준).영역들.Any(Function(x) RelatedAreaService.StripBuho(x).Trim = kv.Key) _
                           AndAlso Not 계획영역들.Any(Function(x) RelatedAreaService.StripBuho(x).Trim = kv.Key) Then
                            줄맵(기준).영역들.Add(kv.Key)
                        End If
                    End If
                Next
            End If

            ' Every standard has a line, even one with no areas and zero totals.
            Return kq
        End Function

        ' 키워드가 맞아도 영역명에 이 낱말이 들어 있으면 그 키워드로는 매칭하지 않는다.
        Private Shared ReadOnly 제외 As New Dictionary(Of String, String()) From {
            {"성교육", {"인성"}}
        }

        Public Shared Function 접기(영역명 As String) As 항목
            Dim s As String = If(영역명, "").Trim()
            If s = "" Then Return Nothing
            ' 영역명과 키워드 모두 글자·숫자만 남겨 비교 — 띄어쓰기나 부호가 달라도 잡히게
            Dim 공백없음 As String = New String(s.Where(Function(c) Char.IsLetterOrDigit(c)).ToArray())
            For Each 기준항목 In 목록
                For Each kw In 기준항목.키워드
                    ' Keywords are stripped the same way, so "인터넷 중독" still matches "인터넷중독".
                    Dim 키 As String = New String(kw.Where(Function(c) Char.IsLetterOrDigit(c)).ToArray())
                    ' Matching is a plain substring test and returns the first hit in list order,
                    ' so the order of 목록 and of each keyword array decides which standard wins
                    ' when several keywords fit.
                    If 공백없음.Contains(키) Then
                        Dim 제외됨 As Boolean = False
                        ' The exclusion table is looked up by the raw keyword. For example, "인성교육"
                        ' contains "성교육", but its "인성" blocks that match, so it falls through to
                        ' the 인성교육 standard.
                        If 제외.ContainsKey(kw) Then
                            For Each b In 제외(kw)
                                If 공백없음.Contains(b) Then
                                    제외됨 = True
                                    Exit For
                                End If
                            Next
                        End If
                        If Not 제외됨 Then Return 기준항목
                    End If
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' 범교과 기준 주제 목록. 갈래: 안전·건강 / 인성 / 진로 / 민주시민 / 인권 / 다문화 / 통일 / 독도 / 경제·금융 / 환경.
        ''' 기준시간: '기준시수'가 있으면 시간으로, 없으면 권장시수·횟수·편성 의무/권장 순으로 쓴다.
        ''' </summary>
        Public Shared ReadOnly 목록 As 항목() = {
            New 항목("안전·건강", "학교폭력 예방교육", 11, 0, "", True, "학교폭력", "사이버폭력"),
            New 항목("안전·건강", "성교육·양성평등교육", 15, 20, "", True, "성교육", "양성평등", "성폭력", "가정폭력", "성매매"),
            New 항목("안전·건강", "생명존중·자살예방(사회정서)", 6, 0, "", True, "생명존중", "자살"),
            New 항목("안전·건강", "보건교육", 17, 0, "", True, "보건", "감염병"),
            New 항목("안전·건강", "소방 안전교육(소방훈련)", 0, 0, "연 1회 이상", True, "소방"),
            New 항목("안전·건강", "안전교육(7대 표준안)", 51, 0, "", True, "생활안전", "교통안전", "신변", "아동학대", "실종", "유괴", "재난", "직업안전", "응급처치", "심폐소생", "약물", "사이버중독", "과의존", "인터넷 중독", "생존수영", "과학실", "화재"),
            New 항목("안전·건강", "영양·식생활 교육", 0, 0, "연 2회 이상", True, "영양", "식생활", "식품"),
            New 항목("인성", "인성교육", 0, 0, "", True, "인성", "언어순화"),
            New 항목("인성", "교육활동 침해행위 예방교육", 0, 0, "연 1회 이상", True, "교육활동침해", "침해"),
            New 항목("인성", "디지털 역량(안전·윤리·시민성·리터러시)", 0, 0, "", True, "디지털", "정보교육"),
            New 항목("진로", "진로교육", 0, 0, "", True, "진로", "꿈끼"),
            New 항목("민주시민", "민주시민교육", 0, 0, "", False, "민주시민", "자치", "선거", "세계시민"),
            New 항목("인권", "장애인식 개선교육", 2, 0, "", True, "장애"),
            New 항목("인권", "인권교육", 0, 0, "", False, "인권") With {.경기전용 = True},
            New 항목("다문화", "다문화 이해 교육", 0, 2, "", False, "다문화"),
            New 항목("통일", "통일교육", 0, 5, "", True, "통일"),
            New 항목("독도", "독도교육", 0, 10, "", False, "독도"),
            New 항목("경제·금융", "경제·금융교육", 0, 0, "", False, "경제", "금융"),
            New 항목("환경", "환경·지속가능발전교육", 0, 0, "", True, "환경", "생태", "지속가능")
        }

    End Class

End Namespace
