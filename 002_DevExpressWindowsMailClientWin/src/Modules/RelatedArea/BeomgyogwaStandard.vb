Imports System.Text

Namespace Modules.RelatedArea

    ''' <summary>
    ''' 경기도교육청 「2026학년도 초등학교교육과정 편성 교육활동 기준 안내」의 표에서 옮겨 적은 실시 기준입니다.
    ''' 
    ''' 이 표의 이름은 「그 문서에 쓰인 이름」입니다.
    ''' 학교가 지침 파일 본문에 적은 이름은 이것과 글자가 조금씩 다를 수 있습니다
    ''' (예: "학교폭력 예방교육" ↔ "학교폭력예방"). 그래서 같은 것을 찾을 때
    ''' "같음"은 한결 너그럽게 봅니다. 이 이름 사전은 그 "다른 이름"을 모은 것입니다.
    ''' </summary>
    Public Module BeomgyogwaStandard

        Public Enum 요구갈래
            ' 문서에서 항목마다 붙어 있던 성격 표지(시수 ·횟수 ·의무 ·권장)입니다.
            시수
            횟수
            의무
            권장
        End Enum

        ''' <summary>
        ''' 문서의 기준 항목 한 줄 — 번호·범주·이름·시수·성격·내려가는말.
        ''' </summary>
        Public Class 기준항목
            Public 연번 As Integer
            Public 갈래 As String = ""
            Public 이름 As String = ""
            Public 시수 As Integer = 0                       ' 0이면 시수로 재지 않는 항목
            Public 성격 As 요구갈래 = 요구갈래.권장
            Public 말 As String = ""
            Public 대상 As String = ""                       ' 대상 학년·참여 형태 등. 표에서 비면 ""
            ''' <summary>
            ''' The 학자연계 flag only affects the list printed by 글로; it plays no part in
            ''' classification.
            ''' </summary>
            Public 학자연계 As Boolean = False               ' 문서가 학교자율시간과의 연계를 허용하면서
                                                             ' 학교자율시간 "단독"으로는 편성하지 않는 항목
        End Class

        ''' <summary>
        ''' 「이름이 다른 것」에 대한 모음입니다.
        ''' 키 = 문서에 쓰인 이름(=기준항목.이름), 값 = 학교가 같은 것으로 적었을 법한 다른 이름들.
        ''' </summary>
        Private ReadOnly 다른이름 As New Dictionary(Of String, String()) From {
            {"학생안전교육 7대영역", {"생활안전", "교통안전", "폭력예방 및 신변보호", "폭력 및 신변안전", "약물중독예방", "사이버중독예방", "재난안전", "직업안전", "응급처치"}},
            {"아동안전교육", {"아동학대예방교육", "성폭력예방교육", "실종유괴예방교육", "감염병 및 약물 오남용 예방", "재난대비안전교육"}},
            {"성교육", {"성교육"}},
            {"양성평등교육", {"양성평등"}},
            {"건강한 식생활 및 영양교육", {"영양·식생활교육", "영양식생활교육", "건강한식생활"}},
            {"학교폭력 예방교육", {"학교폭력예방", "사이버폭력예방"}},
            {"학교언어순화교육", {"언어순화교육", "학교언어순화"}},
            {"인터넷·스마트폰 과의존 예방교육", {"인터넷스마트폰 과의존예방교육", "인터넷 스마트폰 과의존예방교육"}},
            {"교육활동 침해행위 예방교육", {"교육활동침해행위예방교육"}},
            {"디지털 시민교육", {"디지털시민교육"}},
            {"진로교육", {"진로체험교육", "진로교육"}},
            {"인권교육", {"학생인권교육"}},
            {"장애인식 개선교육", {"장애인식개선교육", "장애인식개선(장애이해)교육"}},
            {"청소년 노동인권", {"노동인권"}},
            {"다문화 이해 교육", {"다문화교육", "다문화이해교육"}},
            {"경제·금융교육", {"경제,금융교육", "경제금융교육"}},
            {"환경·지속가능발전교육", {"생태전환 환경교육", "환경,지속가능한 발전교육", "환경지속가능발전교육"}},
            {"독서인문교육 및 정보활용교육", {"독서 및 정보활용교육", "독서인문교육 및 정보활용교육"}},
            {"놀이 활동 활성화", {"놀이활동활성화"}},
            {"올바른 국어 사용 교육", {"올바른 국어사용 교육", "올바른국어사용교육"}},
            {"다양한 가족형태에 대한 사회적 인식개선 교육", {"다양한가족형태에 대한 사회인식개선교육", "다양한가족 형태에 대한 사회적 인식개선교육"}},
            {"정보교육", {"정보교육", "에듀테크"}}
        }

        Private _표 As List(Of 기준항목)

        ''' <summary>문서를 옮겨 적은 기준표</summary>
        Public Function 표() As List(Of 기준항목)
            ' Every call after the first returns the same list instance, so a caller that edits it
            ' changes the standard for all later comparisons.
            If _표 IsNot Nothing Then Return _표
            Dim _items As New List(Of 기준항목)

            Dim 더하기 As Action(Of Integer, String, String, Integer, 요구갈래, String, String, Boolean) =
                Sub(no, 갈, nm, hr, sg, 말, 대상, 학자)
                    _items.Add(New 기준항목() With {.연번 = no, .갈래 = 갈, .이름 = nm, .시수 = hr, .성격 = sg, .말 = 말, .대상 = 대상, .학자연계 = 학자})
                End Sub

            더하기.Invoke(1, "안전·건강", "학생안전교육 7대영역", 51, 요구갈래.시수, "연간 51시간(생활안전·교통안전·폭력예방및신변보호·약물및사이버중독예방·재난안전·직업안전·응급처치)", "", False)
            더하기.Invoke(2, "안전·건강", "아동안전교육", 0, 요구갈래.의무, "아동복지법 — 성폭력예방 6개월 1회(연 4시간 이상) · 실종유괴예방 3개월 1회(연 10시간 이상) · 감염병및약물오남용 3개월 1회(연 10시간 이상) · 재난대비 6개월 1회(연 6시간 이상) · 교통안전 2개월 1회(연 10시간 이상)", "", False)
            더하기.Invoke(3, "안전·건강", "보건교육", 17, 요구갈래.시수, "연간 17차시 이상(1개 학년 이상)", "1개 학년 이상", True)
            더하기.Invoke(4, "안전·건강", "성교육", 20, 요구갈래.시수, "연간 20시간 이상 확보 노력(교육부 15시간 실시 의무)", "", True)
            더하기.Invoke(5, "안전·건강", "양성평등교육", 15, 요구갈래.시수, "15시간 이상 · 가정폭력예방 매년 1회 1시간 이상 · 성폭력예방 매년 1회 1시간 이상 · 디지털 성폭력 예방 별도 편성", "", True)
            더하기.Invoke(6, "안전·건강", "학생건강체력평가", 0, 요구갈래.의무, "초 4~6학년 대상 실시(초3 시범)", "4~6학년", False)
            더하기.Invoke(7, "안전·건강", "학생생존수영교육", 0, 요구갈래.권장, "초3 실기 10차시 이상 · 초4 실기 6차시 이상", "3~4학년", False)
            더하기.Invoke(8, "안전·건강", "건강한 식생활 및 영양교육", 0, 요구갈래.횟수, "매년 2회 이상", "", False)
            더하기.Invoke(9, "안전·건강", "생명존중 및 자살예방교육", 6, 요구갈래.시수, "연간 6시간 실시 의무(사회정서교육)", "", False)
            더하기.Invoke(10, "안전·건강", "학교폭력 예방교육", 11, 요구갈래.시수, "학급당 11차시 이상(사이버폭력 예방 3차시 이상 포함)", "", False)
            더하기.Invoke(11, "안전·건강", "학교언어순화교육", 0, 요구갈래.권장, "매년 1회 이상", "", False)
            더하기.Invoke(12, "안전·건강", "인터넷·스마트폰 과의존 예방교육", 0, 요구갈래.횟수, "초 학기별 1회 이상", "", False)
            더하기.Invoke(13, "안전·건강", "과학실 안전교육", 0, 요구갈래.의무, "학교 여건에 맞게 교육과정에 반영", "", False)
            더하기.Invoke(14, "인성", "인성교육", 0, 요구갈래.의무, "도덕·실과·정보 등 관련 교과를 통해 통합 운영 권장", "", False)
            더하기.Invoke(15, "인성", "교육활동 침해행위 예방교육", 0, 요구갈래.횟수, "연 1회 이상", "", False)
            더하기.Invoke(16, "인성", "디지털 시민교육", 5, 요구갈래.의무, "의무 · 5시간 이상 권장(디지털 역량교육)", "", True)
            더하기.Invoke(17, "진로", "진로교육", 0, 요구갈래.의무, "의무 · 모든 교과 학기별 2시간 권장", "", True)
            더하기.Invoke(18, "민주시민", "민주시민교육", 0, 요구갈래.권장, "통합교과·국어·사회·도덕 등과 통합 운영", "", False)
            더하기.Invoke(19, "인권", "인권교육", 4, 요구갈래.의무, "학기당 2시간 이상(연간 4시간)", "", True)
            더하기.Invoke(20, "인권", "장애인식 개선교육", 2, 요구갈래.시수, "연간 2시간 실시 의무(매년 1회 이상, 1시간 이상)", "", False)
            더하기.Invoke(21, "인권", "청소년 노동인권", 2, 요구갈래.의무, "각급학교 연간 2시간 이상", "", False)
            더하기.Invoke(22, "다문화", "다문화 이해 교육", 2, 요구갈래.시수, "연간 2시간 실시 의무", "", True)
            더하기.Invoke(23, "통일", "통일교육", 5, 요구갈래.의무, "의무 · 연간 5시간 이상 권장(통일교육주간 5월 4주)", "", False)
            더하기.Invoke(24, "독도", "독도교육", 10, 요구갈래.권장, "연간 10시간 이상 권장", "", False)
            더하기.Invoke(25, "경제·금융", "경제·금융교육", 0, 요구갈래.권장, "학교급별 1개 학년", "1개 학년", True)
            더하기.Invoke(26, "환경·지속가능발전", "환경·지속가능발전교육", 4, 요구갈래.의무, "의무 · 1인당 연간 4차시 이상 권장", "", True)
            더하기.Invoke(27, "", "발명교육", 0, 요구갈래.권장, "학교 여건에 맞게 교육과정에 반영", "", False)
            더하기.Invoke(28, "", "메이커교육", 0, 요구갈래.권장, "학교 여건에 맞게 교육과정에 반영", "", False)
            더하기.Invoke(29, "", "문화예술교육", 0, 요구갈래.권장, "학교 여건에 맞게 교육과정에 반영", "", False)
            더하기.Invoke(30, "", "독서인문교육 및 정보활용교육", 0, 요구갈래.의무, "학교도서관 연계 독서기반 통합·융합 프로젝트", "", False)
            더하기.Invoke(31, "", "놀이 활동 활성화", 0, 요구갈래.의무, "학교 여건에 맞게 교육과정에 반영", "", False)
            더하기.Invoke(32, "", "올바른 국어 사용 교육", 0, 요구갈래.권장, "학교 여건에 맞게 교육과정에 반영", "", False)
            더하기.Invoke(33, "", "인구교육", 0, 요구갈래.의무, "학교 여건에 맞게 교육과정에 반영", "", False)
            더하기.Invoke(34, "", "다양한 가족형태에 대한 사회적 인식개선 교육", 0, 요구갈래.권장, "학교 여건에 맞게 교육과정에 반영", "", False)
            더하기.Invoke(35, "", "정보교육", 34, 요구갈래.시수, "연간 34시간(5~6학년 실과 17차시 포함)", "", True)
            더하기.Invoke(36, "", "STEAM교육", 0, 요구갈래.권장, "학교 여건에 맞게 교육과정에 반영", "", False)

            _표 = _items
            Return _표
        End Function

        ''' <summary>비교용 다듬기 — 앞뒤 빈 칸을 자르고, 빈 칸·문장부호·"및"을 모두 뺀다.</summary>
        Private Function 다듬기(s As String) As String
            Dim t As String = (If(s, "")).Trim()
            ' "및" is removed wherever it appears, not only as a separate word. "독서인문교육 및 정보활용교육"
            ' becomes "독서인문교육정보활용교육".
            Dim 떼낼것 As String() = {" ", "·", ",", "、", "(", ")", "（", "）", "및", "・"}
            For Each 한토막 In 떼낼것
                t = t.Replace(한토막, "")
            Next
            Return t
        End Function

        ''' <summary>학교가 적은 이름이 기준 이름과 「같은 것」인지 — 다듬은 것이 같음 → 끝의 "교육"을 뗀 것이 같음.</summary>
        Private Function 같은것인가(기준이름 As String, 학교이름 As String) As Boolean
            Dim a As String = 다듬기(기준이름)
            Dim b As String = 다듬기(학교이름)
            ' Blank or null names never match anything, so a school row with an empty name always
            ' ends up in 우리에만.
            If a = "" OrElse b = "" Then Return False
            If a = b Then Return True                              ' 다듬은 것이 같음
            ' 다듬은 것의 앞머리 — 끝의 "교육"을 떼냄. 없으면 그대로.
            Dim a앞 As String = If(a.EndsWith("교육"), a.Substring(0, a.Length - 2), a)
            Dim b앞 As String = If(b.EndsWith("교육"), b.Substring(0, b.Length - 2), b)
            ' An empty stem never counts as a match.
            If a앞 <> "" AndAlso a앞 = b앞 Then Return True
            Return False
        End Function

        ''' <summary>학교 목록(이름·시수) 중, 기준 항목과 「같은 것으로 볼 수 있는」 줄을 모두 돌려준다.</summary>
        Public Function 학교줄찾기(기준 As 기준항목,
                               학교목록 As IEnumerable(Of Tuple(Of String, Integer))) As List(Of Tuple(Of String, Integer))
            Dim 찾았을때 As New List(Of Tuple(Of String, Integer))
            ' Lookup is by the exact 기준항목.이름 string. Renaming a 표() entry without renaming its key
            ' here silently drops its aliases. Items with no key match only by their own name.
            Dim 다른이름들 As String() = If(다른이름.ContainsKey(기준.이름), 다른이름(기준.이름), New String() {})
            For Each 줄 In 학교목록
                Dim 학교이름 As String = 줄.Item1
                ' One school row can match several standard items, because alias lists overlap
                ' (e.g. "교통안전" only through 학생안전교육 7대영역). A row then counts toward each of them.
                If 같은것인가(기준.이름, 학교이름) Then
                    찾았을때.Add(줄)
                Else
                    Dim 다른이름으로도 = False
                    For Each q In 다른이름들
                        If 같은것인가(q, 학교이름) Then
                            다른이름으로도 = True
                            Exit For
                        End If
                    Next
                    If 다른이름으로도 Then 찾았을때.Add(줄)
                End If
            Next
            Return 찾았을때
        End Function

        ''' <summary>
        ''' 결과 — 빠진것/모자란것/맞는것/시수없음/우리에만 다섯 통.
        ''' </summary>
        Public Function 대조(학교목록 As IEnumerable(Of Tuple(Of String, Integer))) As 대조결과
            Dim res As New 대조결과()
            ' Rows are keyed by their raw name, so two rows with the same name are claimed or left
            ' over together.
            Dim 건드린 As New HashSet(Of String)()               ' 기준표 항목과 엮인 학교 이름

            ' 학교목록 is walked once for each of the 36 standard items and once more below, so it
            ' must give the same rows on every pass; a one-shot sequence would leave later items
            ' looking missing.
            For Each 기준 In 표()
                Dim 찾았을때 = 학교줄찾기(기준, 학교목록)
                For Each 줄 In 찾았을때
                    건드린.Add(줄.Item1)
                Next

                ' The order of tests matters. No matching row puts an item in 빠진것 even when it has
                ' no hours. 시수 0 puts it in 시수없음 whatever hours the school wrote. Only after both
                ' are ruled out are hours compared.
                If 찾았을때.Count = 0 Then
                    res.빠진것.Add(기준)
                ElseIf 기준.시수 <= 0 Then
                    res.시수없음.Add(기준)                       ' 시수로 안 재는 항목 — 횟수/의무/권장
                Else
                    ' Hours from every matching row are added. Example: "학교폭력예방" 8 and "사이버폭력예방" 3
                    ' give 11 against 11, so the item lands in 맞는것. Enumerable.Sum throws
                    ' OverflowException if the total passes Integer.MaxValue.
                    Dim 학교시수 As Integer = 찾았을때.Sum(Function(x) x.Item2)
                    If 학교시수 >= 기준.시수 Then
                        res.맞는것.Add(기준)
                    Else
                        res.모자란것.Add(Tuple.Create(기준, 학교시수))
                    End If
                End If
            Next

            ' 문서에 없는 것 — 우리가 자체로 넣은 것. 잘못이 아니라 학교의 자체 계획.
            For Each 줄 In 학교목록
                ' Rows come out in input order. A name that appears twice with no match is listed
                ' twice.
                If Not 건드린.Contains(줄.Item1) Then
                    res.우리에만.Add(줄.Item1)
                End If
            Next

            Return res
        End Function

        ''' <summary>대조 결과를 교사용 설명글로</summary>
        Public Function 글로(res As 대조결과, 학년 As Integer) As String
            Dim sb As New StringBuilder()
            sb.AppendLine($"{학년}학년 관련영역을 경기도교육청 「2026학년도 초등 학교교육과정 편성 교육활동 기준 안내」와 견주었습니다.")
            sb.AppendLine()

            sb.AppendLine($"◆ 기준에 못 미치는 것 {res.모자란것.Count}가지")
            For Each x In res.모자란것
                sb.AppendLine($"   · {x.Item1.이름} — 우리 {x.Item2}시간 / 기준 {x.Item1.시수}시간  ({x.Item1.말})")
            Next
            sb.AppendLine()

            sb.AppendLine($"◆ 목록에 아예 없는 것 {res.빠진것.Count}가지")
            For Each x In res.빠진것
                ' Hour-based items show their required hours. Others show their 성격 label, since
                ' their 시수 is 0.
                sb.AppendLine($"   · {x.이름}" & If(x.시수 > 0, $" (기준 {x.시수}시간)", $" ({성격말(x.성격)})") & $" — {x.말}")
            Next
            sb.AppendLine()

            sb.AppendLine($"◆ 시수를 채운 것 {res.맞는것.Count}가지 · 시수로 안 재는 것(의무·권장·횟수) {res.시수없음.Count}가지")

            If res.우리에만.Count > 0 Then
                sb.AppendLine()
                sb.AppendLine($"◆ 문서에는 없지만 우리가 넣은 것 {res.우리에만.Count}가지 — 잘못이 아닙니다(학교가 더 넣은 것)")
                sb.AppendLine("   " & String.Join(" · ", res.우리에만))
            End If

            ' 문서가 "학교자율시간과 연계해 실시" 라 적은 것 — 학교자율시간으로도 채울 수 있음
            Dim 학자연계항목 = 표().Where(Function(x) x.학자연계).Select(Function(x) x.이름).ToList()
            sb.AppendLine()
            sb.AppendLine("◆ 문서가 「학교자율시간과 연계해 실시」라 적은 것 — 학교자율시간으로도 채울 수 있습니다")
            sb.AppendLine("   " & String.Join(" · ", 학자연계항목))

            Return sb.ToString()
        End Function

        ''' <summary>
        ''' 짧게 — 「참고사항」블록 본문으로 들어갈 짧은 글.
        ''' </summary>
        Public Function 짧게글로(res As 대조결과, 학년 As Integer) As String
            Dim sb As New StringBuilder()
            sb.AppendLine("* 참고사항")
            sb.AppendLine()
            sb.AppendLine($"   맞음 {res.맞는것.Count}   ·   시간 모자람 {res.모자란것.Count}   ·   목록에 없음 {res.빠진것.Count}")

            ' When nothing is short or missing, the detail sections are skipped and only the
            ' counts line and the all-clear sentence remain.
            If res.모자란것.Count = 0 AndAlso res.빠진것.Count = 0 Then
                sb.AppendLine()
                sb.AppendLine("기준에 모자라거나 빠진 것이 없습니다.")
                Return sb.ToString()
            End If

            ' 단순 나열. 기준의 설명글은 붙이지 않는다.
            If res.모자란것.Count > 0 Then
                sb.AppendLine()
                sb.AppendLine($"◆ 시간이 모자란 것 {res.모자란것.Count}가지  (우리 / 기준)")
                For Each x In res.모자란것
                    sb.AppendLine($"     · {x.Item1.이름}   {x.Item2} / {x.Item1.시수}시간")
                Next
            End If

            If res.빠진것.Count > 0 Then
                sb.AppendLine()
                sb.AppendLine($"◆ 목록에 없는 것 {res.빠진것.Count}가지")
                For Each x In res.빠진것
                    sb.AppendLine($"     · {x.이름}" & If(x.시수 > 0, $"   {x.시수}시간", ""))
                Next
            End If

            Return sb.ToString()
        End Function

        ''' <summary>요구갈래 말</summary>
        Public Function 성격말(g As 요구갈래) As String
            Select Case g
                Case 요구갈래.시수 : Return "시수 정함"
                Case 요구갈래.횟수 : Return "횟수만 정함"
                Case 요구갈래.의무 : Return "의무"
                ' 권장 and any other value fall through to this label.
                Case Else : Return "권장"
            End Select
        End Function

        ''' <summary>대조 결과 다섯 통</summary>
        Public Class 대조결과
            Public 빠진것 As New List(Of 기준항목)                            ' 기준표에 있는데 학교에 한 줄도 없음
            ''' <summary>
            ''' Item2 is the school's summed hours, always less than Item1.시수 here.
            ''' </summary>
            Public 모자란것 As New List(Of Tuple(Of 기준항목, Integer))      ' 시수 항목인데 학교시수 < 기준시수
            Public 맞는것 As New List(Of 기준항목)                           ' 시수 항목인데 학교시수 >= 기준시수
            Public 시수없음 As New List(Of 기준항목)                         ' 시수로 안 재는 항목
            Public 우리에만 As New List(Of String)                            ' 기준표에 없는데 학교는 넣음 — 학교 자체 편성
        End Class

    End Module
End Namespace
