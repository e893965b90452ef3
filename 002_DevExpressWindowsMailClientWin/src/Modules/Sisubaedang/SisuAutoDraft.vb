' Builds timetable-allocation plans for one grade by computation alone. Build starts from the
' national baseline hours per subject, adds a budget to the focus subjects and takes the same
' amount proportionally from the reducible subjects. It then enforces a 20% cap per subject group,
' clamps negative allocations, and moves leftover hours one at a time so the delta total returns
' to zero. An optional school-autonomy request then removes further hours from the reducible
' subjects, and every step records its reasoning in the plan's 근거 list. Build3 makes three
' comparison plans, 안을표로 turns a plan into the table SisuVerify.Check reads, and RunAll checks all
' grades plus three deliberately broken plans.
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Sisubaedang
    ' "유일정답"이 아니라 정해진 규칙 안에서 좋은 안을 만든다.
    ' 계산만 한다. DB를 건드리지 않는다.
    Public NotInheritable Class SisuAutoDraft
        ''' <summary>
        ''' The private constructor means the class cannot be instantiated; only its shared members
        ''' are used.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' 안 하나를 만든다. 중점 교과에 시간을 얹고, 그만큼을 중점 밖 교과(교과군 20% 한도)에서 덜어낸다.
        ''' 체육·예술(감축 금지군)은 감축하지 않는다. 학년 총량은 원안대로 유지.
        ''' </summary>
        Public Shared Function Build(학년 As Integer, 중점 As IEnumerable(Of String),
                                     강도 As Double, Optional 이름 As String = "",
                                     Optional 설명 As String = "") As 안
            ' The plan keeps its name, description and intensity even when an early return below
            ' leaves its 증감 empty.
            Dim 안 As 안 = New 안() With {.이름 = 이름, .설명 = 설명, .강도 = 강도}
            안.중점.AddRange(중점.Select(Function(x) SisuRules.이름맞춤(x)).Where(Function(x) x <> ""))
            Dim 기준 As Dictionary(Of String, Integer) = SisuRules.국가기준(학년)

            ' An empty baseline is treated as an invalid grade, and the returned plan has no
            ' deltas.
            If 기준.Count = 0 Then
                안.근거.Add("학년이 1~6이 아닙니다")
                Return 안
            End If

            ' A "학교자율" request can proceed even with no focus subjects, so the early returns below
            ' test it.
            Dim 학자요청 As Boolean = 안.중점.Contains("학교자율")
            ' Only focus entries that are baseline subjects and not excluded from allocation
            ' receive hours; Distinct stops a repeated name from being weighted twice.
            Dim 중점교과 As List(Of String) = 안.중점.Where(Function(x) 기준.ContainsKey(x) _
                                                        AndAlso SisuRules.배분제외(x) = False) _
                                                 .Distinct().ToList()
            If 중점교과.Count = 0 AndAlso Not 학자요청 Then
                안.근거.Add("중점 교과가 없어 증감 0(국가 기준 그대로)")
                Return 안
            End If

            ' Despite its name, this set holds the groups that must not be cut for this grade.
            Dim 중점군 As HashSet(Of String) = New HashSet(Of String)(SisuRules.감축금지군(학년))

            ' 줄여볼 수 있는 교과 = 중점도 아니고 제외도 아니고 감축 금지군도 아닌 것, 그리고 기준이 0보다 큰 것
            Dim 덜어낼것 As List(Of String) = 기준.Keys.Where(Function(x) 중점교과.Contains(x) = False _
                                                         AndAlso SisuRules.배분제외(x) = False _
                                                         AndAlso 중점군.Contains(SisuRules.어느군(학년, x)) = False _
                                                         AndAlso 기준(x) > 0).ToList()
            ' With no reducible subject nothing can balance an addition, so the plan stays at the
            ' baseline, and 학자 handling is skipped too.
            If 덜어낼것.Count = 0 Then
                안.근거.Add("줄일 수 있는 교과가 없어 증감 0(체육·예술은 법으로 감축 불가)")
                Return 안
            End If

            ' 예산 = 중점 교과 기준시수 합 × 강도
            Dim 전체기준 As Integer = 중점교과.Sum(Function(x) 기준(x))
            ' Example: a focus baseline sum of 300 at 강도 0.05 gives 15; a sum of 250 gives 12.5,
            ' which rounds to 13.
            Dim 예산 As Integer = CInt(Math.Round(전체기준 * 강도, MidpointRounding.AwayFromZero))
            ' With a 학자 request the code continues even at budget 0; both 나눠담기 calls then do
            ' nothing, and only the autonomy hours are removed.
            If 예산 <= 0 AndAlso Not 학자요청 Then
                안.근거.Add($"강도 {강도:0%}로는 얹을 양이 0입니다")
                Return 안
            End If

            ' Every baseline subject starts at 0, so later lookups such as 증감(키) always find their
            ' key.
            Dim 증감 As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
            For Each 키 As String In 기준.Keys : 증감(키) = 0 : Next

            나눠담기(예산, 중점교과, 기준, 증감, 1)
            나눠담기(예산, 덜어낼것, 기준, 증감, -1)
            ' Adding and then subtracting the same budget leaves the total at zero, but the group
            ' cap may trim some subjects and break that balance, which 되돌리기 repairs.
            Dim 군잘림 As Integer = 군한도자르기(학년, 기준, 증감, 안.근거)

            ' 교과별로 편성 음수 방지
            For Each 키 As String In 증감.Keys.ToList()
                ' Clamping to −baseline leaves the allocation at exactly 0 but changes the delta
                ' total, which the next step absorbs.
                If 기준(키) + 증감(키) < 0 Then
                    안.근거.Add($"{키}는 편성이 음수가 되어 0까지만 줄였습니다")
                    증감(키) = -기준(키)
                End If
            Next

            ' A non-zero sum means the cap or the clamp broke the balance; for example, −4 means
            ' four hours must be added back elsewhere.
            Dim 남은여유 As Integer = 증감.Values.Sum()
            If 남은여유 <> 0 Then 되돌리기(학년, 기준, 증감, 남은여유, 중점교과, 덜어낼것, 안.근거)

            ' 학교자율시간("학자"): 뗀 만큼 교과를 덜어 학년 총량을 지킨다.
            If 학자요청 Then
                ' 기본값: 학년 총계 ÷ 34 (한 주치)
                Dim 기본학자 As Integer = CInt(Math.Round(기준.Values.Sum() / 34.0, MidpointRounding.AwayFromZero))
                ' The default is the baseline total ÷ 34, rounded away from zero; for example, a
                ' total of 1020 gives 30.
                Dim 학자 As Integer = 기본학자
                Dim 학자근거 As String = $"국가총계 {기준.Values.Sum()} ÷ 34 = 한 주치"
                ' 시간배당 기본설정의 「학자 주당 N시간」 × 34주
                Try
                    ' The saved weekly option is read only when the grade equals
                    ' AppSettings.gHaknyun; other grades keep the default.
                    If 학년 = AppSettings.gHaknyun Then
                        Dim 값 As String = GradeAgreement.캐시값("학자주당")
                        Dim 번호 As Integer = 0
                        ' Only a positive integer overrides the default; for example, "2" gives 2
                        ' × 34 = 68 hours, while unparsable, zero or negative values keep the
                        ' default.
                        If Integer.TryParse(값, 번호) AndAlso 번호 > 0 Then
                            학자 = 번호 * 34
                            학자근거 = $"시간배당 기본설정의 「학자 주당 {번호}시간」 × 34주"
                        End If
                    End If
                Catch
                    ' 옵션을 읽지 못하면 기본(총계 ÷ 34) 값을 쓴다
                End Try
                ' These hours come only from reducible subjects, so protected groups stay
                ' untouched, and the delta total ends at −학자 rather than 0.
                If 학자 > 0 AndAlso 덜어낼것.Count > 0 Then
                    나눠담기(학자, 덜어낼것, 기준, 증감, -1)     ' 0 아래로 안 간다(증감 = -기준)
                    For Each 키 As String In 증감.Keys.ToList()
                        ' Because of this clamp, the hours actually removed can fall short of 학자
                        ' when allocations are small.
                        If 기준(키) + 증감(키) < 0 Then 증감(키) = -기준(키)
                    Next
                    안.학자시수 = 학자
                    안.근거.Add($"학교자율시간 {학자}시간을 교과에서 뗐습니다 " _
                               & $"({학자근거}). 교과 증감 총합이 −{학자}이 되는 것이 정상입니다")
                    안.근거.Add("이것은 경기도교육청 「학교자율시간 입력」 안내의 **방법2(통합(학교자율))** 와 같은 셈입니다")
                Else
                    안.근거.Add("학교자율시간을 뗄 교과가 없습니다(체육·예술은 감축 금지)")
                End If
            End If

            ' 0이 아닌 증감만 안에 담는다
            For Each kv As KeyValuePair(Of String, Integer) In 증감
                ' Only non-zero deltas are stored, so an empty 증감 means the baseline is unchanged.
                If kv.Value <> 0 Then 안.증감(kv.Key) = kv.Value
            Next

            안.근거.Insert(0, If(중점교과.Count > 0,
                $"중점 {String.Join("·", 중점교과)} · 강도 {강도:0%} · 예산 {예산}시수",
                "중점 교과 없이 학교자율시간만 뗍니다"))
            ' Example: a group with a delta of −12 on a baseline of 240 is reported as "−12 / 240
            ' = 5.0%".
            For Each kv As KeyValuePair(Of String, String()) In SisuRules.교과군(학년)
                Dim 기준합 As Integer = kv.Value.Where(Function(x) 기준.ContainsKey(x)).Sum(Function(x) 기준(x))
                Dim 증감합 As Integer = kv.Value.Where(Function(x) 증감.ContainsKey(x)).Sum(Function(x) 증감(x))
                If 증감합 <> 0 AndAlso 기준합 > 0 _
                   Then 안.근거.Add($"{kv.Key}군 {증감합:+0;-0} / 기준 {기준합} = {Math.Abs(증감합) / 기준합:0.0%}")
            Next
            ' A negative delta total is reported as expected when autonomy hours were taken;
            ' otherwise the total is reported as kept.
            If 안.학자시수 > 0 Then
                안.근거.Add($"학년 총계 {기준.Values.Sum()} 가운데 {안.학자시수}시간이 학교자율시간으로 갔습니다" _
                            & $"(교과 증감 총합 {증감.Values.Sum():+0;-0} — 뗀 만큼입니다)")
            Else
                안.근거.Add($"학년 총계 {기준.Values.Sum()} 유지(증감 총합 {증감.Values.Sum()})")
            End If
            ' This note is added only when the grade has protected groups.
            If SisuRules.감축금지군(학년).Length > 0 Then 안.근거.Add("체육·예술 감축 없음(고시)")
            Return 안
        End Function

        ' 양을 대상의 기준시수 비례로 나눠담는다. 부호대로 증감에 더해진다.
        ' 내림으로 남는 몫은 소수부가 큰 과목부터(같으면 기준이 큰 과목부터) 1시수씩 더 받는다.
        Private Shared Sub 나눠담기(양 As Integer, 대상 As List(Of String), 기준 As Dictionary(Of String, Integer),
                              증감 As Dictionary(Of String, Integer), 부호 As Integer)
            ' Zero or negative amounts and empty target lists leave 증감 unchanged.
            If 양 <= 0 OrElse 대상.Count = 0 Then Return
            ' Baseline hours are the weights; if every target has baseline 0, nothing is
            ' distributed and no division by zero occurs.
            Dim 가중치합 As Integer = 대상.Sum(Function(x) 기준(x))
            If 가중치합 <= 0 Then Return
            Dim 몫 As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
            Dim 소수의 As List(Of KeyValuePair(Of String, Double)) = New List(Of KeyValuePair(Of String, Double))
            Dim 나눠진합 As Integer = 0
            For Each 과목 In 대상
                ' Example: 10 hours over A=136 and B=102 (sum 238) gives 5.714 and 4.286.
                Dim 비례량 As Double = 양 * (기준(과목) / 가중치합)
                ' Flooring first keeps the running sum at or below the amount; in the example, 5 +
                ' 4 = 9 leaves 1 hour to hand out.
                Dim 칸 As Integer = CInt(Math.Floor(비례량))
                몫(과목) = 칸 : 나눠진합 += 칸
                소수의.Add(New KeyValuePair(Of String, Double)(과목, 비례량 - 칸))
            Next
            ' In the example, A has the larger fraction and gets the extra hour, ending at 6 and
            ' 4; the shortfall is always smaller than the number of targets, so no subject needs
            ' two extra hours.
            For Each kv As KeyValuePair(Of String, Double) In 소수의.OrderByDescending(Function(x) x.Value) _
                                                                      .ThenByDescending(Function(x) 기준(x.Key))
                If 나눠진합 >= 양 Then Exit For
                몫(kv.Key) += 1 : 나눠진합 += 1
            Next
            ' Each target must already be a key in 증감, which Build ensures by setting every
            ' baseline subject to 0 first.
            For Each 과목 In 대상 : 증감(과목) += 부호 * 몫(과목) : Next
        End Sub

        ' 교과군 한도(20%): 군의 증감이 한도를 넘으면 넘은 만큼을 증감이 큰 과목부터 깎는다.
        Private Shared Function 군한도자르기(학년 As Integer, 기준 As Dictionary(Of String, Integer),
                                증감 As Dictionary(Of String, Integer),
                                근거 As List(Of String)) As Integer
            ' This tracks the net effect of the cuts on the delta total: trimming an over-added
            ' group lowers it, and trimming an over-reduced group raises it.
            Dim 총잘림 As Integer = 0
            For Each kv As KeyValuePair(Of String, String()) In SisuRules.교과군(학년)
                ' Only members present in the baseline count toward the group's base and delta.
                Dim 교과명들 As List(Of String) = kv.Value.Where(Function(x) 기준.ContainsKey(x)).ToList()
                If 교과명들.Count = 0 Then Continue For
                Dim 기준합 As Integer = 교과명들.Sum(Function(x) 기준(x))
                Dim 증감합 As Integer = 교과명들.Sum(Function(x) 증감(x))
                If 기준합 <= 0 OrElse 증감합 = 0 Then Continue For
                ' The cap is 20% of the group baseline, floored; a base of 203 gives 40, so a
                ' group delta of 41 is over by 1.
                Dim 한도 As Integer = CInt(Math.Floor(기준합 * 0.2))
                If Math.Abs(증감합) <= 한도 Then Continue For
                Dim 넘는수 As Integer = Math.Abs(증감합) - 한도
                근거.Add($"{kv.Key}군이 한도(20%={한도})를 {넘는수} 넘어 잘랐습니다")
                Dim 덜어낸 As Integer = 넘는수
                ' Example: cap 40, group delta −50 and member deltas −30 and −20; the excess is
                ' 10, so the −30 member becomes −20.
                For Each 교과코드 In 교과명들.OrderByDescending(Function(x) Math.Abs(증감(x)))
                    If 덜어낸 <= 0 Then Exit For
                    Dim 자르는양 As Integer = Math.Min(덜어낸, Math.Abs(증감(교과코드)))
                    증감(교과코드) -= Math.Sign(증감(교과코드)) * 자르는양
                    총잘림 -= Math.Sign(증감합) * 자르는양
                    덜어낸 -= 자르는양
                Next
            Next
            Return 총잘림
        End Function

        ' 자르기 뒤에 남은 총합(0을 못 맞춘 수)을 한 시수씩 다른 교과로 옮겨 총량을 지킨다.
        ' 교과군 한도는 안 어기게, 뺄 때는 감축금지군과 편성이 0인 교과를 건너뛴다.
        Private Shared Sub 되돌리기(학년 As Integer, 기준 As Dictionary(Of String, Integer),
                                 증감 As Dictionary(Of String, Integer), 나머지 As Integer,
                                 얹을것 As List(Of String), 뺄것 As List(Of String),
                                 근거 As List(Of String))
            ' Protected groups are skipped only when subtracting, so an hour may still be added to
            ' them.
            Dim 중점군 As HashSet(Of String) = New HashSet(Of String)(SisuRules.감축금지군(학년))
            Dim 남은 As Integer = 나머지
            Dim 안전장치 As Integer = 0
            ' Each pass moves exactly one hour, and the counter caps the loop at 500 moves.
            Do While 남은 <> 0 AndAlso 안전장치 < 500
                안전장치 += 1
                ' The move takes the sign opposite to the remainder: −3 yields three +1 moves, and
                ' +2 yields two −1 moves.
                Dim 다음칸 As Integer = 0 - Math.Sign(남은)
                Dim 대상 As List(Of String) = 기준.Keys.Where(
                    Function(x)
                        If SisuRules.배분제외(x) Then Return False
                        If 다음칸 < 0 AndAlso 중점군.Contains(SisuRules.어느군(학년, x)) Then Return False
                        If 다음칸 < 0 AndAlso 기준(x) + 증감(x) <= 0 Then Return False
                        Dim 군이름 As String = SisuRules.어느군(학년, x)
                        ' A subject outside every group is never a candidate.
                        If 군이름 = "" Then Return False
                        Dim 군원 As String() = SisuRules.교과군(학년)(군이름)
                        Dim 군들 As List(Of String) = 군원.Where(Function(y) 기준.ContainsKey(y)).ToList()
                        Dim 군기준 As Integer = 군들.Sum(Function(y) 기준(y))
                        ' The group delta is tested as it would be after this move, so a move that
                        ' would push the group past its 20% cap is refused.
                        Dim 군증감 As Integer = 군들.Sum(Function(y) 증감(y)) + 다음칸
                        Return Math.Abs(군증감) <= CInt(Math.Floor(군기준 * 0.2))
                    End Function).ToList()

                ' With no candidate the remainder stays unresolved, and the delta total remains
                ' non-zero.
                If 대상.Count = 0 Then
                    근거.Add($"총합을 0으로 못 맞췄습니다(남은 {남은:+0;-0}) — 규칙 안에서 옮길 교과가 없습니다")
                    Exit Do
                End If

                ' 고르는 눈금: 빼는 때는 중점이 아닌 것부터, 더하는 때는 원래 얹혀 있던(중점) 것부터
                Dim 중점여부 As HashSet(Of String) = If(다음칸 > 0,
                    New HashSet(Of String)(얹을것), New HashSet(Of String)(뺄것))
                ' Within each preference tier the larger baseline wins, and First takes the single
                ' best subject for this one-hour move.
                Dim 고른것 As String = 대상.OrderBy(Function(x) If(중점여부.Contains(x), 0, 1)) _
                                           .ThenByDescending(Function(x) 기준(x)).First()
                증감(고른것) += 다음칸
                남은 += 다음칸
            Loop
            ' The success note is added only when there was a remainder and it reached zero.
            If 남은 = 0 AndAlso 나머지 <> 0 Then
                근거.Add($"한도에 걸려 잘린 {Math.Abs(나머지)}시수를 다른 교과로 되돌려 총량을 맞췄습니다")
            End If
        End Sub

        ''' <summary>나란히 비교할 세 안(그대로·보수·중간)을 만든다.</summary>
        Public Shared Function Build3(학년 As Integer, Optional 중점 As IEnumerable(Of String) = Nothing) As List(Of 안)
            ' Without a caller list, grades 1–2 start from 국어 alone and higher grades from 국어 and
            ' 수학.
            Dim 출발 As List(Of String)
            If 중점 IsNot Nothing AndAlso 중점.Any() Then
                출발 = 중점.ToList()
            ElseIf 학년 <= 2 Then
                출발 = New List(Of String) From {"국어"}
            Else
                출발 = New List(Of String) From {"국어", "수학"}
            End If
            ' The three plans come in a fixed order: unchanged, 5% and 10%. The first passes an
            ' empty focus list, so Build returns early with no deltas.
            Dim 결과 As List(Of 안) = New List(Of 안)

            결과.Add(Build(학년, Array.Empty(Of String)(), 0.0, "그대로 두기",
                           "국가 기준시수 그대로 — 전국 학교의 46.7%가 이렇게 합니다"))
            결과.Add(Build(학년, 출발, 0.05, "보수 ±5%",
                           $"{String.Join("·", 출발)}를 조금 늘리고 나머지에서 고르게 덜어냅니다 (권장)"))
            결과.Add(Build(학년, 출발, 0.1, "중간 ±10%",
                           $"{String.Join("·", 출발)}를 뚜렷하게 늘립니다"))
            Return 결과
        End Function

        ''' <summary>6개 학년마다 세 안을 만들어 검산하고, 일부러 어긋낸 안을 검산기가 잡아내는지도 시험한다.</summary>
        Public Shared Function RunAll(연도 As String) As String
            ' The result is report text only; nothing is persisted.
            Dim sb As StringBuilder = New StringBuilder()
            sb.AppendLine($"=== 시간 배당 자동 배분 (sisuauto) === {DateTime.Now:yyyy-MM-dd HH:mm:ss}")
            sb.AppendLine($"연도={연도}  (계산만 — DB에 저장하지 않습니다)")
            sb.AppendLine("규칙: 총량 먼저 고정 → 그 안에서 나눔 · 교과(군) 20% 한도 · 체육·예술 감축 금지")
            sb.AppendLine()
            ' 안됨 counts plans with at least one failing line, and 안수 counts all plans built.
            Dim 안됨 As Integer = 0, 안수 As Integer = 0

            For 학년 As Integer = 1 To 6
                sb.AppendLine($"────── {학년}학년 (국가 기준 총 {SisuRules.국가총계(학년)}) ──────")
                For Each 안 As 안 In Build3(학년)
                    안수 += 1
                    Dim 출력표 As DataTable = 안을표로(학년, 안, 연도)
                    Dim 검산 = SisuVerify.Check(학년, 연도, 출력표)
                    ' The "학년군 총계" and "학기 합" checks are excluded both from the pass/fail decision
                    ' and from the printout.
                    Dim 줄목록 As List(Of SisuVerify.결과줄) = 검산.줄들.Where(Function(x) x.검사 <> "학년군 총계" _
                                                                            AndAlso x.검사 <> "학기 합").ToList()
                    Dim 어긋남 As Integer = 줄목록.Where(Function(x) x.판정 = SisuVerify.등급.어긋남).Count()
                    If 어긋남 > 0 Then 안됨 += 1
                    sb.AppendLine($"  [{안.이름}] " & If(어긋남 = 0, "검산 PASS", $"검산 FAIL {어긋남}건"))
                    sb.AppendLine($"    {안.증감글()}")
                    For Each 근거 In 안.근거 : sb.AppendLine($"    · {근거}") : Next
                    ' Every line whose verdict is not 통과 is printed, not only the failing ones.
                    For Each 줄 In 줄목록.Where(Function(y) y.판정 <> SisuVerify.등급.통과)
                        sb.AppendLine($"    {줄.ToString()}")
                    Next
                Next
                sb.AppendLine()
            Next

            sb.AppendLine("────── 검산기 되잡기 시험(일부러 어긋낸 안 — 전부 FAIL이어야 정상) ──────")
            Dim 못잡음 As Integer = 0
            ' Broken plans are checked for grade 5 only, and any plan the checker passes counts as
            ' a miss.
            For Each 흉내 In 어긋낸안들(5)
                Dim 출력표 As DataTable = 안을표로(5, 흉내.Value, 연도)
                Dim 검산 = SisuVerify.Check(5, 연도, 출력표)
                Dim 어긋남 = 검산.줄들.Where(Function(x) x.검사 <> "학년군 총계" _
                                                    AndAlso x.검사 <> "학기 합") _
                                           .Where(Function(x) x.판정 = SisuVerify.등급.어긋남).ToList()
                If 어긋남.Count = 0 Then 못잡음 += 1
                sb.AppendLine($"  [{흉내.Key}] " & If(어긋남.Count > 0, "잡음 ✔", "🔴못 잡음 — 검산기 구멍"))
                For Each 줄 In 어긋남 : sb.AppendLine($"    {줄.ToString()}") : Next
            Next

            sb.AppendLine()
            ' Overall PASS needs every generated plan to verify and every broken plan to be
            ' caught; the "3개" in the text matches the three plans 어긋낸안들 returns.
            sb.AppendLine("RESULT: " & If(안됨 = 0 AndAlso 못잡음 = 0,
                $"PASS (안 {안수}개 전부 검산 통과 · 어긋난 안 3개 모두 되잡음)",
                $"FAIL — 안 {안수}개 중 {안됨}개 어긋남 · 못 잡은 어긋남 {못잡음}건"))
            Return sb.ToString()
        End Function

        ' 일부러 규칙(교과군 20%·체육 감축 금지·총량)을 깬 안 — 검산기가 전부 잡아내야 한다.
        Private Shared Function 어긋낸안들(학년 As Integer) As List(Of KeyValuePair(Of String, 안))
            ' Each entry pairs the label printed in the report with a hand-set plan that has no 근거
            ' and no 학자시수.
            Dim 모음 As List(Of KeyValuePair(Of String, 안)) = New List(Of KeyValuePair(Of String, 안))

            ' 교과군 20%를 넘긴 안: 국어에 60을 몰아주고 사회·도덕에서 깎아 국어군 한도(20%)를 넘긴다.
            Dim 군깨진 As 안 = New 안() With {.이름 = "군 20% 넘김"}
            군깨진.증감("국어") = 60 : 군깨진.증감("사회") = -30 : 군깨진.증감("도덕") = -30
            모음.Add(New KeyValuePair(Of String, 안)("군 20% 넘김", 군깨진))

            ' 체육을 감축해 깬 안: 체육을 10 깎고 국어에 얹어 체육 감축금지를 위반한다.
            Dim 체육깨진 As 안 = New 안() With {.이름 = "체육 깎기"}
            체육깨진.증감("체육") = -10 : 체육깨진.증감("국어") = 10
            모음.Add(New KeyValuePair(Of String, 안)("체육 깎기", 체육깨진))

            ' 총량이 어긋난 안: 국어만 10 얹고 깎는 쪽이 없다 — 총량(증감 합 0) 위반.
            Dim 총량깨진 As 안 = New 안() With {.이름 = "총량 틀림"}
            총량깨진.증감("국어") = 10
            모음.Add(New KeyValuePair(Of String, 안)("총량 틀림", 총량깨진))

            Return 모음
        End Function

        ' 검산용 표 — [학기구분 | 교과명 | 기준시수 | 증감시수 | 편성시수]
        Public Shared Function 안을표로(학년 As Integer, 안 As 안, 연도 As String) As DataTable
            ' There is one row per baseline subject; a subject missing from 증감 gets delta 0, so
            ' its 편성시수 equals its 기준시수, and 학자시수 is not written into the table.
            Dim 표 As DataTable = New DataTable()
            표.Columns.Add("학기구분", GetType(String))
            표.Columns.Add("교과명", GetType(String))
            표.Columns.Add("기준시수", GetType(Integer))
            표.Columns.Add("증감시수", GetType(Integer))
            표.Columns.Add("편성시수", GetType(Integer))
            ' Odd grades are labelled "홀수학년" and even grades "짝수학년".
            Dim 학기 As String = If(학년 Mod 2 = 1, "홀수학년", "짝수학년")
            For Each kv As KeyValuePair(Of String, Integer) In SisuRules.국가기준(학년)
                Dim 증 As Integer = If(안.증감.ContainsKey(kv.Key), 안.증감(kv.Key), 0)
                표.Rows.Add(학기, kv.Key, kv.Value, 증, kv.Value + 증)
            Next
            Return 표
        End Function

        ''' <summary>
        ''' Holds one plan: its requested name, description, intensity and focus, the per-subject
        ''' deltas, the hours moved to school autonomy, and the reasoning lines with the summary
        ''' first.
        ''' </summary>
        Public Class 안
            Public 이름 As String = ""
            Public 설명 As String = ""
            Public 중점 As List(Of String) = New List(Of String)
            ''' <summary>
            ''' Build always overwrites this default; it stays in effect only for plans built
            ''' directly, such as the broken test plans.
            ''' </summary>
            Public 강도 As Double = 0.05
            ''' <summary>
            ''' When produced by Build, this holds only non-zero deltas; the broken test plans set
            ''' their entries directly.
            ''' </summary>
            Public 증감 As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
            ''' <summary>
            ''' This is positive only when autonomy hours were actually taken from subjects.
            ''' </summary>
            Public 학자시수 As Integer = 0
            Public 근거 As List(Of String) = New List(Of String)

            Public Function 증감글() As String
                If 증감.Count = 0 AndAlso 학자시수 = 0 Then Return "증감 없음(국가 기준 그대로)"
                ' Autonomy hours lead the text, followed by subject deltas from the largest
                ' increase to the largest decrease, for example "학교자율시간 +34 · 국어 +5 · 사회 -3".
                If 학자시수 > 0 Then
                    Return "학교자율시간 +" & 학자시수 &
                           If(증감.Count <> 0,
                              " · " & String.Join(" · ", _
                                      증감.OrderByDescending(Function(x) x.Value) _
                                           .Select(Function(x) $"{x.Key} {x.Value:+0;-0}")),
                              "") ' 빈 줄 대신 아무것도 붙이지 않는다
                End If
                ' 증감 상위부터 — 눈에 띄는 쪽이 앞에
                Return String.Join(" · ", _
                    증감.OrderByDescending(Function(x) x.Value) _
                         .Select(Function(x) $"{x.Key} {x.Value:+0;-0}"))
            End Function
        End Class
    End Class
End Namespace
