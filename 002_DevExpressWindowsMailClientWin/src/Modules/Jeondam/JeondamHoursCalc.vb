' Computes specialist-teacher weekly hours for a grade 1-6 timetable and searches for a good
' specialist assignment. Weekly hours per subject come from JeondamRule, or else from annual-hour
' tables divided by 34 weeks; multiplied by the per-grade class counts from 학급수맵, they give a
' teacher's load. AI배정 resets the TeacherAlloc rows that are not kept and runs GreedyPass up to
' 1200 times with one shared Random. It scores each result with BandShortfall, 담임실수업편차, 묶음벌점,
' 전담부하편차, 담임실수업고르기 and SubjectScatter, then restores the best HoursMap snapshot. HoursMap is the
' shared state every metric reads through GetHourTriples, so trial moves must always pair AddHours
' with RemoveHours.
Imports System.Text.Json

Namespace Modules.Jeondam

    ''' <summary>
    ''' 시간표 전담시수 계산 공용 로직
    ''' - 학급수맵: EduApiClient로 어느 YYYY_X반이 존재하는지 조사
    ''' - 연간시수: 2022개정 NEIS 교육과정 기준
    ''' - 교사주당: 과목×학년 리스트로부터 주당시수 합산
    ''' </summary>
    Public Module JeondamHoursCalc

        ' ── 편차·벌점 상수 (한 곳) — 조정은 여기서 ──
        Public 편차동률허용 As Double = 0.05      ' 편차가 같을 때 "동점" 으로 봐주는 폭
        ''' <summary>
        ''' Spread target checked in AI배정: once both the current and the best homeroom spread are
        ''' within it (plus 0.0001), teacher-load spread becomes the first comparison criterion.
        ''' </summary>
        Public 담임편차목표 As Double = 2.0        ' 실수업 최대-최소 편차 목표
        ''' <summary>
        ''' Used by 묶음벌점: a subject held by N distinct teachers adds (N-1) times this, so with 1.0
        ''' three teachers on one subject add 2.
        ''' </summary>
        Public 벌점_과목쪼개기 As Double = 1.0     ' (과목)에 교사 N명 → (N-1)*이
        ''' <summary>
        ''' Per-unit gap penalty in 묶음벌점: a teacher whose sorted grades are 3 and 5 gets 2 × 0.3 =
        ''' 0.6.
        ''' </summary>
        Public 벌점_학년거리 As Double = 0.3       ' 인접 학년 간격 2↑ 일 때 간격당
        ''' <summary>
        ''' Subtracted once for each complete pair (1-2, 3-4, 5-6) a teacher holds; because each
        ''' teacher's total is floored at 0, it can only offset that teacher's own gap penalty.
        ''' </summary>
        Public 가점_학년군 As Double = 0.2         ' 같은 학년군(1-2/3-4/5-6) 묶음 쪽 벌점 감면

        ''' <summary>주당시수: 전담몫 우선, 없으면 교과 ÷34주 근사</summary>
        Public Function 주당시수(과목 As String, 학년 As Integer) As Integer
            ' The name is first folded to its group code, so names that map to a grouped code
            ' share one JeondamRule entry and one table entry.
            Dim code = 과목코드로(과목)
            Dim mok = JeondamRule.전담몫시수(code, 학년)
            ' Any result of zero or more wins, even 0, which makes the subject contribute no
            ' hours; only a negative value falls back to the annual table.
            If mok >= 0 Then Return mok
            ' 전담몫에 없는 경우 → 연간/34
            Return 교과표준시수(과목, 학년)
        End Function

        ' 20260923 표준 주당시수(연간/34) — 사이클무관 "원칙 주당"
        Public Function 교과표준시수(과목 As String, 학년 As Integer) As Integer
            Dim code = 과목코드로(과목)
            Dim y = 연간시수(code, 학년)
            If y <= 0 Then Return 0
            ' Annual hours over a 34-week year, rounded half away from zero: 204 → 6, 128 → 3.76 →
            ' 4, 400 → 11.76 → 12. An unknown code or a grade outside 1-6 has already returned 0
            ' through the guard above.
            Return CInt(Math.Round(y / 34.0, MidpointRounding.AwayFromZero))
        End Function

        ' 20260923 과목명 → 과목그룹코드
        '  진로/동아리/종합/자율(자/동/진/종)→창체(창), 바른슬기/즐생슬기/슬기→통합(통)
        Private Function 과목코드로(과목 As String) As String
            ' Null or padded names are normalized before lookup; the two remaps then fold several
            ' codes into the grouped keys the annual tables use, so a name coded "진" is looked up
            ' as "창".
            Dim code = SubjectCatalog.NameToCode(If(과목, "").Trim())
            If code = "자" OrElse code = "동" OrElse code = "진" OrElse code = "종" Then code = "창"        ' 진로/종합 → 창체
            If code = "바" OrElse code = "슬" OrElse code = "즐" Then code = "통"                            ' 바른/슬기/즐생 → 통합
            Return code
        End Function

        ' 20260923 [과목그룹코드]로 학년 연간시수(NEIS 2022개정) 조회.
        '  - 진로/동아리/종합은 '창'(창의적 체험활동)에 합산되어 관리됨
        '  - 바른슬기(바)/슬기로운생활(즐)/슬기로운통합(슬)은 '통'에 합산
        Private Function 연간시수(code As String, grade As Integer) As Integer

            ' The tables are rebuilt on every call. Grades 3-4 and 5-6 differ only in 실 and 영, and
            ' the grade 1-2 table holds just four codes, so any other code for those grades yields
            ' 0.
            Dim 표_34주_345 As New Dictionary(Of String, Integer) From {
                {"국", 204},
                {"사", 102},
                {"도", 34},
                {"수", 136},
                {"과", 102},
                {"실", 0},
                {"체", 102},
                {"음", 68},
                {"미", 68},
                {"영", 68},
                {"창", 102}
            }
            Dim 표_34주_56 As New Dictionary(Of String, Integer) From {
                {"국", 204},
                {"사", 102},
                {"도", 34},
                {"수", 136},
                {"과", 102},
                {"실", 68},
                {"체", 102},
                {"음", 68},
                {"미", 68},
                {"영", 102},
                {"창", 102}
            }
            Dim 표_34주_12 As New Dictionary(Of String, Integer) From {
                {"국", 240},
                {"수", 128},
                {"통", 400},
                {"창", 138}
            }

            Dim dic As Dictionary(Of String, Integer)
            ' Grade selects the table; any grade outside 1-6 returns 0, which 교과표준시수 and 주당시수 then
            ' pass on as 0 hours.
            Select Case grade
                Case 1, 2
                    dic = 표_34주_12
                Case 3, 4
                    dic = 표_34주_345
                Case 5, 6
                    dic = 표_34주_56
                Case Else
                    Return 0
            End Select

            ' Codes missing from the chosen table give 0 rather than an exception.
            If dic.ContainsKey(code) Then Return dic(code)
            Return 0
        End Function

        ''' <summary>학급수맵(학년 → YYYY_N반 개수) — EduApiClient로 조사</summary>
        Public Function 학급수맵() As Dictionary(Of Integer, Integer)
            Try
                ' City and school settings are passed as empty strings when unset; a Nothing
                ' result returns Nothing, so callers can tell "no data" apart from an empty map.
                Dim rows = DevExpress.WindowsMailClient.Win.Services.EduApiClient.GradeClassLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""))
                If rows Is Nothing Then Return Nothing

                Dim m As New Dictionary(Of Integer, Integer)

                For Each row In rows
                    ' Each row is one class. A grade text such as "3학년" becomes 3, and rows that
                    ' fail to parse or fall outside 1-6 are dropped, so grades with no classes are
                    ' simply absent from the map.
                    Dim grade = If(row.ContainsKey("grade"), row("grade"), "").Replace("학년", "").Trim()
                    Dim gInt = 0
                    Integer.TryParse(grade, gInt)
                    If gInt >= 1 AndAlso gInt <= 6 Then
                        ' Counts rows per grade: two rows for grade 3 give m(3) = 2.
                        m(gInt) = If(m.ContainsKey(gInt), m(gInt) + 1, 1)
                    End If
                Next
                Return m
            Catch
                ' Any exception raised during the call or the parsing returns Nothing instead of a
                ' partial map.
                Return Nothing
            End Try
        End Function

        ''' <summary>교사주당: 선택된 과목×학년 리스트 기반 합산</summary>
        Public Function 교사주당(과목들 As IEnumerable(Of String),
                              학년들 As IEnumerable(Of Integer),
                              classMap As Dictionary(Of Integer, Integer)) As Integer
            ' Returns 0 when any of the inputs is Nothing.
            If 과목들 Is Nothing OrElse 학년들 Is Nothing OrElse classMap Is Nothing Then Return 0

            Dim total As Integer = 0
            ' Every nonblank subject is paired with every grade (a cross product) and weighted by
            ' that grade's class count. For example, 영어 over grades 3 and 4 with 2 and 3 classes
            ' adds 2 × weekly(영어,3) + 3 × weekly(영어,4). Grades missing from classMap add nothing.
            For Each s In 과목들
                If String.IsNullOrWhiteSpace(s) Then Continue For
                For Each g In 학년들
                    Dim per = 주당시수(s, g)
                    Dim cnt = If(classMap.ContainsKey(g), classMap(g), 0)
                    total += per * cnt
                Next
            Next
            Return total
        End Function

        ''' <summary>교사주당(Pairs): 이미 확정된 (과목,학년) 조합을 직접 합산</summary>
        Public Function 교사주당Pairs(pairs As IEnumerable(Of Tuple(Of String, Integer)),
                                       classMap As Dictionary(Of Integer, Integer)) As Integer
            ' Unlike 교사주당, only the listed pairs count and no cross product is formed; a pair
            ' listed twice is summed twice.
            If pairs Is Nothing OrElse classMap Is Nothing Then Return 0
            Dim total As Integer = 0
            For Each p In pairs
                Dim cnt = If(classMap.ContainsKey(p.Item2), classMap(p.Item2), 0)
                total += 주당시수(p.Item1, p.Item2) * cnt
            Next
            Return total
        End Function

        ''' <summary>단일 과목+학년 1쌍의 기여시수(=주당×반수)</summary>
        Public Function 기여(과목 As String, 학년 As Integer, classMap As Dictionary(Of Integer, Integer)) As Integer
            ' A Nothing map, or a grade without classes, gives 0.
            Dim cnt = If(classMap IsNot Nothing AndAlso classMap.ContainsKey(학년), classMap(학년), 0)
            Return 주당시수(과목, 학년) * cnt
        End Function

        ''' <summary>
        ''' 부족분(need) 채우기 추천 생성
        ''' - 상위 N개 추천 (기여량이 need에 가까운 순)
        ''' - taken: 이미 사용 중인 (과목|학년) 키 집합 (중복 회피용)
        ''' </summary>
        Public Function 맞춤추천(need As Integer,
                                 classMap As Dictionary(Of Integer, Integer),
                                 taken As HashSet(Of String),
                                 Optional 후보과목() As String = Nothing,
                                 Optional maxN As Integer = 3) As List(Of Suggestion)

            Dim result As New List(Of Suggestion)
            ' A need of zero or less, or a missing class map, yields an empty list.
            If need <= 0 OrElse classMap Is Nothing Then Return result

            ' Without an explicit candidate list, a fixed set of eight subjects is tried. Only
            ' grades 3-6 are considered, and keys already in taken are skipped; those keys use the
            ' same "과목|학년" form as Suggestion.Key.
            Dim subjects = (If(후보과목, {"체육", "음악", "미술", "영어", "과학", "실과", "도덕", "사회"}))
            Dim cands As New List(Of Suggestion)
            For Each s In subjects
                For g As Integer = 3 To 6   ' 후보는 3~6학년
                    Dim key = s & "|" & g
                    If taken IsNot Nothing AndAlso taken.Contains(key) Then Continue For
                    Dim per = 기여(s, g, classMap)   ' 기여 = 주당 × 반수
                    ' Pairs with no weekly hours or no classes drop out here.
                    If per <= 0 Then Continue For
                    cands.Add(New Suggestion With {.과목 = s, .학년 = g, .시수 = per, .Key = key})
                Next
            Next

            ' Sorts closest to need first, then prefers the candidate that does not exceed need,
            ' then orders by subject name. With need 5, candidates of 4 and 6 are both 1 away, and
            ' 4 wins.
            cands = cands.OrderBy(Function(c) Math.Abs(need - c.시수)) _
                 .ThenBy(Function(c) If(c.시수 <= need, 0, 1)) _
                 .ThenBy(Function(c) c.과목).ToList()

            ' Takes at most maxN items; the count is checked after adding, so a maxN of 0 or less
            ' still returns one item.
            For Each c In cands
                result.Add(c)
                If result.Count >= maxN Then Exit For
            Next

            Return result
        End Function

        ''' <summary>
        ''' One recommendation row. 시수 is the total over all classes of that grade, and Key matches
        ''' the taken-set format, so a chosen suggestion can be added back to that set.
        ''' </summary>
        Public Class Suggestion
            Public 과목 As String = ""
            Public 학년 As Integer = 0
            Public 시수 As Integer = 0
            Public Key As String = ""
            Public Overrides Function ToString() As String
                Return $"{학년}학년 {과목} +{시수}"
            End Function
        End Class

        ''' <summary>학년 → 연간 수업시수</summary>
        Public Function 연간수업시수(grade As Integer) As Integer
            ' Indexed by grade - 1. Grades outside 1-6 give 0, which makes that grade's homeroom
            ' target 0 minus its specialist hours.
            Dim 연간 = {864, 880, 986, 986, 1088, 1088}
            If grade < 1 OrElse grade > 6 Then Return 0
            Return 연간(grade - 1)
        End Function

        ''' <summary>학년 → 담임 주당 실수업 목표 (학년별 전담시수를 뺀 값)</summary>
        Public Function 담임실수업맵(teachers As IEnumerable(Of TeacherAlloc)) As Dictionary(Of Integer, Double)
            ' Gives homeroom weekly hours per class: the annual total / 34 minus the specialist
            ' hours held for that grade, without multiplying by class count. For grade 3, 986/34 =
            ' 29, and specialists holding 3 h 영어 and 3 h 체육 leave 23.
            Dim map As New Dictionary(Of Integer, Double)
            For g = 1 To 6
                map(g) = (연간수업시수(g) / 34.0) - 전담시수At(teachers, g)
            Next
            Return map
        End Function

        ''' <summary>특정 학년(g)의 전담시수 합</summary>
        Private Function 전담시수At(teachers As IEnumerable(Of TeacherAlloc), g As Integer) As Integer
            ' Sums the hours element of every triple whose grade is g, across all teachers;
            ' Nothing lists or rows contribute nothing, and BanMap overrides are not consulted
            ' here.
            Dim total As Integer = 0
            If teachers IsNot Nothing Then
                For Each t In teachers
                    If t Is Nothing Then Continue For
                    For Each tri In t.GetHourTriples()
                        If tri.Item2 = g Then total += tri.Item3
                    Next
                Next
            End If
            Return total
        End Function

        ''' <summary>
        ''' 교사 1명의 전담 주당 합
        ''' - BanMap에 (학년 → 반별 시수)가 있으면 반별 시수를 합산하고,
        '''   없으면 주당시수 × 반수로 계산한다.
        ''' </summary>
        Public Function 교사주당Alloc(t As TeacherAlloc, classMap As Dictionary(Of Integer, Integer)) As Integer
            ' Returns 0 for a missing teacher or a missing class map.
            If t Is Nothing OrElse classMap Is Nothing Then Return 0
            Dim total As Integer = 0
            For Each tri In t.GetHourTriples()
                Dim s As String = tri.Item1
                Dim g As Integer = tri.Item2
                Dim basePer As Integer = tri.Item3
                ' Grades absent from classMap have 0 classes, so both branches below add nothing
                ' for them.
                Dim cnt = If(classMap.ContainsKey(g), classMap(g), 0)

                ' 이 교사가 해당 학년·과목에서 반별 시수 오버라이드를 가지면 사용
                Dim grp As Dictionary(Of Integer, Integer) = Nothing
                ' Each check guards one possibly missing level of the three-level BanMap.
                If t.BanMap IsNot Nothing AndAlso t.BanMap.ContainsKey(s) AndAlso t.BanMap(s) IsNot Nothing _
                        AndAlso t.BanMap(s).ContainsKey(g) Then
                    grp = t.BanMap(s)(g)
                End If
                ' An empty override map is treated the same as having no override.
                If grp Is Nothing OrElse grp.Count = 0 Then
                    ' 오버라이드 없음 — 기존 방식
                    total += basePer * cnt
                Else
                    ' 반별 시수 사용: 1..cnt 반 합산
                    For b = 1 To cnt
                        ' Sums classes 1..cnt; a class missing from the map uses the base hours,
                        ' and keys beyond cnt are ignored. With cnt 3, base 2 and {1:2, 2:0}, the
                        ' sum is 2 + 0 + 2 = 4.
                        total += If(grp.ContainsKey(b), grp(b), basePer)
                    Next
                End If
            Next
            Return total
        End Function

        ''' <summary>학년 → 전담시수 합</summary>
        Public Function 전담시수맵(teachers As IEnumerable(Of TeacherAlloc)) As Dictionary(Of Integer, Integer)
            ' Always has keys 1-6, even for grades that have no classes.
            Dim m As New Dictionary(Of Integer, Integer)
            For g = 1 To 6
                m(g) = 전담시수At(teachers, g)
            Next
            Return m
        End Function

        Public Function 담임실수업고르기(teachers As IEnumerable(Of TeacherAlloc), classMap As Dictionary(Of Integer, Integer)) As Double
            ' Computes the population standard deviation of homeroom targets over grades with at
            ' least one class; AI배정 uses it as a late tiebreak and stores it as bestGroup.
            Dim target = 담임실수업맵(teachers)
            Dim vals As New List(Of Double)
            For g = 1 To 6
                If classMap IsNot Nothing AndAlso classMap.ContainsKey(g) AndAlso classMap(g) > 0 Then
                    If target.ContainsKey(g) Then vals.Add(target(g))
                End If
            Next
            ' Fewer than two active grades have no spread, so the result is 0.
            If vals.Count < 2 Then Return 0
            Dim avg = vals.Average()
            Dim sumSq = 0.0
            For Each v In vals
                sumSq += (v - avg) * (v - avg)
            Next
            ' Example: targets 20 and 24 give a mean of 22 and squared deviations of 4 and 4, so
            ' sqrt(8/2) = 2.
            Return Math.Sqrt(sumSq / vals.Count)
        End Function

        ''' <summary>
        ''' 교사별 전담시수 편차 (max - min). 작을수록 교사 간 부하 밸런스 양호.
        ''' </summary>
        Public Function 전담부하편차(teachers As IEnumerable(Of TeacherAlloc), classMap As Dictionary(Of Integer, Integer)) As Double
            ' Each teacher's load is the sum of weekly hours × the class count of the triple's
            ' grade, without BanMap overrides. The result is max - min over the non-Nothing
            ' teachers; it is 0 when there are none or only one.
            Dim maxHour As Double = Double.MinValue
            Dim minHour As Double = Double.MaxValue
            Dim any As Boolean = False
            For Each t In teachers
                If t Is Nothing Then Continue For
                Dim hour As Double = 0
                For Each tri In t.GetHourTriples()
                    Dim cnt = If(classMap IsNot Nothing AndAlso classMap.ContainsKey(tri.Item2), classMap(tri.Item2), 0)
                    hour += tri.Item3 * cnt
                Next
                any = True
                If hour < minHour Then minHour = hour
                If hour > maxHour Then maxHour = hour
            Next
            If Not any Then Return 0
            Return maxHour - minHour
        End Function

        Public Function 담임실수업편차(teachers As IEnumerable(Of TeacherAlloc), classMap As Dictionary(Of Integer, Integer)) As Double
            ' Range of homeroom targets over grades that have classes; target holds keys 1-6, so
            ' every grade in the loop is present.
            Dim target = 담임실수업맵(teachers)
            Dim maxV As Double = Double.MinValue, minV As Double = Double.MaxValue
            Dim any As Boolean = False
            For g = 1 To 6
                If classMap IsNot Nothing AndAlso classMap.ContainsKey(g) AndAlso classMap(g) > 0 Then
                    any = True
                    If target(g) < minV Then minV = target(g)
                    If target(g) > maxV Then maxV = target(g)
                End If
            Next
            ' No grade with classes gives 0, and a single such grade also gives 0.
            If Not any Then Return 0
            Return maxV - minV
        End Function

        ' ══ 교사별 과목·학년 제약 ══
        '   keep_teachers : 이미 배정된 교사는 손대지 않음 (Slot 또는 이름 매칭)
        '   subject_forbid : 특정 과목을 모두 풀에서 제외
        '   subjects_fix   : 특정 교사에게 맡길 과목을 강제 (이름/Slot 키)
        '   grades_limit   : 특정 교사에게 배정 가능한 학년 제한 (이름/Slot 키 → 학년 set)
        '   target_override: 특정 교사의 주당 목표 시수 오버라이드 (이름/Slot 키 → 시수)
        Public Class 배정제약
            ''' <summary>
            ''' Teacher keys in these collections are Slot or Name values matched through 맞나;
            ''' SubjectForbid subject names are compared with the set's default comparer, so
            ''' exactly.
            ''' </summary>
            Public KeepTeachers As New HashSet(Of String)
            Public SubjectForbid As New HashSet(Of String)
            Public SubjectsFix As New Dictionary(Of String, List(Of String))
            Public GradesLimit As New Dictionary(Of String, HashSet(Of Integer))
            Public TargetOverride As New Dictionary(Of String, Integer)

            ''' <summary>
            ''' True only when no constraint of any kind is set.
            ''' </summary>
            Public ReadOnly Property 비었나 As Boolean
                Get
                    Return KeepTeachers.Count = 0 AndAlso SubjectForbid.Count = 0 _
                        AndAlso SubjectsFix.Count = 0 AndAlso GradesLimit.Count = 0 _
                        AndAlso TargetOverride.Count = 0
                End Get
            End Property

            ' 교사 Slot 또는 이름이 지정된 키와 대소문자 무시하고 정확히 일치하는지
            Public Shared Function 맞나(t As TeacherAlloc, names As IEnumerable(Of String)) As Boolean
                ' Each key is trimmed and blank keys are skipped, so a blank Slot or Name never
                ' matches; matching compares whole strings and ignores case.
                For Each raw In names
                    Dim k = If(raw, "").Trim()
                    If k = "" Then Continue For
                    If String.Equals(k, (If(t.Slot, "")).Trim(), StringComparison.OrdinalIgnoreCase) Then Return True
                    If String.Equals(k, (If(t.Name, "")).Trim(), StringComparison.OrdinalIgnoreCase) Then Return True
                Next
                Return False
            End Function

            ''' <summary>
            ''' Scans the map in enumeration order and returns the first entry whose key names this
            ''' teacher; v is left untouched when nothing matches, so callers preset it.
            ''' </summary>
            Public Function 찾기값(Of TV)(map As Dictionary(Of String, TV), t As TeacherAlloc, ByRef v As TV) As Boolean
                For Each kv In map
                    If 맞나(t, {kv.Key}) Then v = kv.Value : Return True
                Next
                Return False
            End Function

            ''' <summary>
            ''' Each section is optional and read only when its JSON kind is right; a missing or
            ''' mistyped section leaves the default empty collection.
            ''' </summary>
            Public Shared Function FromJson(root As JsonElement) As 배정제약
                Dim c As New 배정제약
                Dim je As JsonElement

                If root.TryGetProperty("keep_teachers", je) AndAlso je.ValueKind = JsonValueKind.Array Then
                    For Each it In je.EnumerateArray()
                        ' Null array elements become empty strings, which 맞나 later ignores.
                        c.KeepTeachers.Add(If(it.GetString(), ""))
                    Next
                End If
                If root.TryGetProperty("subject_forbid", je) AndAlso je.ValueKind = JsonValueKind.Array Then
                    For Each it In je.EnumerateArray()
                        c.SubjectForbid.Add(If(it.GetString(), ""))
                    Next
                End If
                If root.TryGetProperty("subjects_fix", je) AndAlso je.ValueKind = JsonValueKind.Object Then
                    For Each p In je.EnumerateObject()
                        Dim lst As New List(Of String)
                        ' Each property value must itself be an array, since EnumerateArray throws
                        ' otherwise. A teacher entry with an empty list is not stored, so it
                        ' cannot replace that teacher's subjects with nothing.
                        For Each it In p.Value.EnumerateArray()
                            lst.Add(If(it.GetString(), ""))
                        Next
                        If lst.Count > 0 Then c.SubjectsFix(p.Name) = lst
                    Next
                End If
                If root.TryGetProperty("grades_limit", je) AndAlso je.ValueKind = JsonValueKind.Object Then
                    For Each p In je.EnumerateObject()
                        Dim hs As New HashSet(Of Integer)
                        For Each it In p.Value.EnumerateArray()
                            ' GetInt32 requires numeric elements; duplicate grades collapse in the
                            ' set, and empty sets are not stored.
                            hs.Add(it.GetInt32())
                        Next
                        If hs.Count > 0 Then c.GradesLimit(p.Name) = hs
                    Next
                End If
                If root.TryGetProperty("target_override", je) AndAlso je.ValueKind = JsonValueKind.Object Then
                    For Each p In je.EnumerateObject()
                        ' A later duplicate property name overwrites an earlier one.
                        c.TargetOverride(p.Name) = p.Value.GetInt32()
                    Next
                End If
                Return c
            End Function
        End Class

        ''' <summary>
        ''' 교사 배정 결과 행. Slot/담당과목/학년 리스트/학년별 교과별 시수맵을 보관
        '''  - HoursMap 이 존재하면 학년→시수 계산시 이 맵을 사용
        '''  - SubjectGrades 은 구버전 호환: (과목→학년리스트) 맵, 학년마다 표준 주당시수 사용
        ''' </summary>
        Public Class TeacherAlloc
            ''' <summary>
            ''' Slot and Name both act as identity keys for constraints; 묶음벌점 and 쪼개진과목수 tell
            ''' teachers apart by the Slot|Name pair.
            ''' </summary>
            Public Slot As String = ""
            Public Name As String = ""
            Public Subjects As New List(Of String)
            Public Grades As New List(Of Integer)
            ''' <summary>
            ''' Read by GetPairs only when HoursMap is empty, and used in preference to Subjects ×
            ''' Grades.
            ''' </summary>
            Public SubjectGrades As Dictionary(Of String, List(Of Integer)) = Nothing ' 구버전 호환
            ' 학년별·과목별 주당시수 (핵심). 키: 과목, 값: (학년 → 시수)
            ' null/빈 경우 호환 모드 — 구버전 SubjectGrades(또는 Subjects×Grades)를 표준 주당시수로 변환
            Public HoursMap As Dictionary(Of String, Dictionary(Of Integer, Integer)) = Nothing
            ' 반별 시수 오버라이드.
            '   키: 과목, 값: (학년 → (반번호 → 시수))
            '   값이 있으면 그 반의 시수를 사용.
            '   null/빈 경우 기존 "모든 반 동일 시수" 로직 그대로 사용.
            Public BanMap As Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer))) = Nothing

            ' 목표 주당시수
            Public Target As Integer = 20
            ' 20260924 배정에 쓴 표준교실 매핑(음악실/체육관 등). 기본 없음 = 교사명등록실
            Public RoomMap As New Dictionary(Of String, String)

            ''' <summary>(과목, 학년, 주당시수) — 타입 안전, 순서 보장</summary>
            Public Function GetHourTriples() As List(Of Tuple(Of String, Integer, Integer))
                ' HoursMap mode yields only entries with positive hours, in dictionary order. A
                ' non-empty HoursMap whose inner maps are all Nothing or zero yields an empty list
                ' without falling back.
                Dim result As New List(Of Tuple(Of String, Integer, Integer))

                ' 계산모드: HoursMap이 있으면 그것을 기준
                If HoursMap IsNot Nothing AndAlso HoursMap.Count > 0 Then
                    For Each subKv In HoursMap
                        Dim s As String = subKv.Key
                        Dim byGrade As Dictionary(Of Integer, Integer) = subKv.Value
                        If byGrade Is Nothing Then Continue For
                        For Each gKv In byGrade
                            Dim g As Integer = gKv.Key
                            Dim h As Integer = gKv.Value
                            If h > 0 Then result.Add(Tuple.Create(s, g, h))
                        Next
                    Next
                    Return result
                End If

                ' 호환 모드: (과목, 학년) 쌍 + 표준 주당시수
                For Each p In GetPairs()
                    Dim s = p.Item1
                    Dim g = p.Item2
                    ' Fallback hours come from 주당시수 for each pair, so pairs whose subject has no
                    ' standard hours disappear.
                    Dim h = 주당시수(s, g)
                    If h > 0 Then result.Add(Tuple.Create(s, g, h))
                Next
                Return result
            End Function

            ''' <summary>
            ''' (과목, 학년) 쌍 리스트 — 구버전 호환용 (후방호환 노출)
            ''' </summary>
            Public Function GetPairs() As List(Of Tuple(Of String, Integer))
                ' SubjectGrades wins when it is non-empty. Otherwise every subject is paired with
                ' every grade, so 2 subjects and 3 grades give 6 pairs, and an empty Grades list
                ' gives no pairs.
                Dim result As New List(Of Tuple(Of String, Integer))
                If SubjectGrades IsNot Nothing AndAlso SubjectGrades.Count > 0 Then
                    For Each kv In SubjectGrades
                        If kv.Value Is Nothing Then Continue For
                        For Each g In kv.Value
                            result.Add(Tuple.Create(kv.Key, g))
                        Next
                    Next
                ElseIf Subjects IsNot Nothing AndAlso Grades IsNot Nothing Then
                    For Each s In Subjects
                        For Each g In Grades
                            result.Add(Tuple.Create(s, g))
                        Next
                    Next
                End If
                Return result
            End Function
        End Class

        ''' <summary>
        ''' 전담 배정
        '''  여러 차례 탐욕 배정을 시도하고 담임실수업편차·묶음벌점·전담부하편차·시수목표 부족·
        '''  담임실수업고르기·과목 다양도로 비교해 가장 좋은 배정안을 적용한다.
        ''' </summary>
        Public Function AI배정(teachers As List(Of TeacherAlloc),
                             classMap As Dictionary(Of Integer, Integer),
                             Optional allowedGrades As IEnumerable(Of Integer) = Nothing,
                             Optional seed As Integer = -1,
                             Optional reassignAllSubjects As Boolean = False,
                             Optional 제약 As 배정제약 = Nothing,
                             Optional 대상슬롯 As HashSet(Of String) = Nothing,
                             Optional 교사별목표 As Dictionary(Of String, Integer) = Nothing,
                             Optional 교사별과목 As Dictionary(Of String, List(Of String)) = Nothing,
                             Optional 교사별학년 As Dictionary(Of String, List(Of Integer)) = Nothing) As List(Of TeacherAlloc)
            ' A Nothing list returns a new empty list; otherwise the same list is returned with
            ' its rows changed in place.
            If teachers Is Nothing Then Return New List(Of TeacherAlloc)()
            ' The per-call arguments below are written into this constraint object, so a
            ' caller-supplied 배정제약 ends up carrying them too.
            If 제약 Is Nothing Then 제약 = New 배정제약()

            ' 20260420 — 클라이언트 체크박스 선택을 서비스 제약으로 흡수
            '   대상슬롯: 비대상 = keep
            '   교사별목표: 대상교사만 채택
            '   교사별과목/학년: 대상교사만 채택
            If 대상슬롯 IsNot Nothing AndAlso 대상슬롯.Count > 0 Then
                ' Teachers outside the target slot set are added to KeepTeachers by Slot, or by
                ' Name when Slot is blank; a teacher with neither cannot be kept this way.
                For Each t In teachers
                    If t Is Nothing Then Continue For
                    If Not 배정제약.맞나(t, 대상슬롯) Then
                        Dim k = If((t.Slot Is Nothing), "", t.Slot.Trim())
                        If k = "" Then k = If((t.Name Is Nothing), "", t.Name.Trim())
                        If k <> "" Then 제약.KeepTeachers.Add(k)
                    End If
                Next
            End If
            ' Per-call maps overwrite same-keyed constraint entries. Non-positive targets and
            ' empty subject or grade lists are ignored, and lists are copied so later edits by the
            ' caller don't reach the constraint.
            If 교사별목표 IsNot Nothing Then
                For Each kv In 교사별목표
                    If kv.Value > 0 Then 제약.TargetOverride(kv.Key) = kv.Value
                Next
            End If
            If 교사별과목 IsNot Nothing Then
                For Each kv In 교사별과목
                    If kv.Value IsNot Nothing AndAlso kv.Value.Count > 0 Then
                        제약.SubjectsFix(kv.Key) = New List(Of String)(kv.Value)
                    End If
                Next
            End If
            If 교사별학년 IsNot Nothing Then
                For Each kv In 교사별학년
                    If kv.Value IsNot Nothing AndAlso kv.Value.Count > 0 Then
                        제약.GradesLimit(kv.Key) = New HashSet(Of Integer)(kv.Value)
                    End If
                Next
            End If

            ' 20260924 대상학년(허용 학년 중 반이 있는 학년)만 배정 대상.
            Dim active As New List(Of Integer)
            ' Active grades are the allowed ones (1-6 by default) that have at least one class in
            ' classMap, deduplicated and kept in input order; with no classMap none are active and
            ' GreedyPass finds no candidates.
            Dim usableGrades As IEnumerable(Of Integer) = If(allowedGrades, {1, 2, 3, 4, 5, 6})
            For Each g In usableGrades
                If g < 1 OrElse g > 6 Then Continue For
                If classMap Is Nothing OrElse Not classMap.ContainsKey(g) OrElse classMap(g) <= 0 Then Continue For
                If Not active.Contains(g) Then active.Add(g)  ' 20260924 중복 학년 제거
            Next

            ' Candidate subjects for pool teachers; forbidden subjects are removed here, and
            ' GreedyPass filters them again for teachers who use their own lists.
            Dim pool As String() = {"영어", "과학", "체육", "도덕", "음악", "실과", "미술", "즐생", "창(자)"}
            If 제약.SubjectForbid.Count > 0 Then
                pool = pool.Where(Function(s) Not 제약.SubjectForbid.Contains(s)).ToArray()
            End If

            ' Per-teacher flags indexed like teachers: poolTeacher chooses the pool over the
            ' teacher's own Subjects, and keepIdx freezes the teacher's hours.
            Dim poolTeacher(teachers.Count - 1) As Boolean
            Dim keepIdx(teachers.Count - 1) As Boolean

            ' ★유지★ 슬롯의 전담 HoursMap을 사전 보존.
            '   keep 슬롯: 사전 보존 + composition 변경 금지.
            '   그 외 슬롯: 비워서 GreedyPass가 전담 후보로 채운다.
            Dim snapshotKeep As New Dictionary(Of Integer, Dictionary(Of String, Dictionary(Of Integer, Integer)))
            For i = 0 To teachers.Count - 1
                Dim t = teachers(i)
                ' Keep status and target override are resolved through 맞나 against Slot or Name; an
                ' override also changes t.Target on the returned row.
                keepIdx(i) = 배정제약.맞나(t, 제약.KeepTeachers)
                Dim ovr As Integer = 0
                If 제약.찾기값(제약.TargetOverride, t, ovr) AndAlso ovr > 0 Then
                    t.Target = ovr
                End If
                '  20260424 풀(전 과목 후보) 사용 여부:
                '   reassignAllSubjects=True 이거나 담당과목이 비어 있으면 풀을 사용한다.
                '   subjects_fix 제약이 명시된 슬롯은 그 과목만 사용한다.
                Dim subjOvr As List(Of String) = Nothing
                ' A subjects_fix entry replaces the teacher's Subjects with a copy and turns the
                ' pool off. Otherwise the pool is used when reassignAllSubjects is set or the
                ' teacher has no nonblank subject.
                If 제약.찾기값(제약.SubjectsFix, t, subjOvr) AndAlso subjOvr IsNot Nothing AndAlso subjOvr.Count > 0 Then
                    t.Subjects = New List(Of String)(subjOvr)  ' 제약의 과목목록 복사
                    poolTeacher(i) = False                      ' 확정과목만 사용 (풀 미사용)
                Else
                    poolTeacher(i) = reassignAllSubjects OrElse t.Subjects Is Nothing OrElse _
                                      t.Subjects.Where(Function(x) Not String.IsNullOrWhiteSpace(x)).Count = 0
                End If
                ' Kept teachers never draw from the pool; their HoursMap is copied once here and
                ' put back at the start of every pass.
                If keepIdx(i) Then
                    poolTeacher(i) = False
                    If t.HoursMap Is Nothing Then t.HoursMap = New Dictionary(Of String, Dictionary(Of Integer, Integer))
                    ' 보존: 현재 HoursMap을 그대로 사본 저장
                    snapshotKeep(i) = SnapshotMaps(New List(Of TeacherAlloc) From {t})(0)
                Else
                    ' Clearing Grades and SubjectGrades matters. With an empty HoursMap,
                    ' GetHourTriples falls back to GetPairs, and these clears make that fallback
                    ' yield nothing instead of counting old Subjects × Grades pairs as hours.
                    t.HoursMap = New Dictionary(Of String, Dictionary(Of Integer, Integer))()
                    t.SubjectGrades = Nothing
                    t.Grades = New List(Of Integer)()
                End If
            Next

            ' A non-negative seed makes runs repeatable; otherwise TickCount, masked to a
            ' non-negative value, seeds the generator. One Random is shared by all passes.
            Dim rnd As New Random(If(seed >= 0, seed, Environment.TickCount And Integer.MaxValue))

            ' Best-so-far metric values all start at MaxValue, so the first pass always wins.
            Dim bestBand As Double = Double.MaxValue
            ' "시수목표 허용오차(2h)는 동점으로 간주하고" 이후 지표를 계속 평가한다.
            Dim bestSpread As Double = Double.MaxValue
            Dim bestBundle As Double = Double.MaxValue
            Dim bestLoad As Double = Double.MaxValue
            Dim bestGroup As Double = Double.MaxValue
            Dim bestScat As Double = Double.MaxValue
            Dim bestSnap As List(Of Dictionary(Of String, Dictionary(Of Integer, Integer))) = Nothing

            ' The loop variable only counts passes; the shortfall tolerance given to GreedyPass
            ' and BandShortfall is the fixed 2. Passes 1-600 run GreedyPass with 전형모드 on, and
            ' passes 601-1200 run it off.
            For tol = 1 To 1200
                For i = 0 To teachers.Count - 1
                    If keepIdx(i) Then
                        ' Kept teachers get the same snapshot object back on every pass;
                        ' GreedyPass never adds hours to kept rows, so that object stays
                        ' unchanged.
                        teachers(i).HoursMap = snapshotKeep(i)
                    Else
                        teachers(i).HoursMap = New Dictionary(Of String, Dictionary(Of Integer, Integer))()
                    End If
                Next
                GreedyPass(teachers, classMap, active, pool, poolTeacher, 2, rnd, keepIdx, 제약, tol <= 600)

                ' Scores the finished pass; every metric is better when lower.
                Dim band = BandShortfall(teachers, classMap, 2)
                Dim spread = 담임실수업편차(teachers, classMap)
                Dim bund = 묶음벌점(teachers)
                Dim seq  = 담임실수업고르기(teachers, classMap)
                Dim load = 전담부하편차(teachers, classMap)
                Dim scat = SubjectScatter(teachers)
                Dim better As Boolean = False
                ' bothOk needs both the current and the best spread within 담임편차목표. On the first
                ' pass bestSpread is MaxValue, so the else branch runs and accepts. Differences of
                ' 0.0001 or less count as equal, and a spread up to 편차동률허용 worse still counts as
                ' tied.
                Dim bothOk As Boolean = (spread <= 담임편차목표 + 0.0001) AndAlso (bestSpread <= 담임편차목표 + 0.0001)
                ' Order used when both meet the spread target: teacher load, spread, bundle
                ' penalty, band shortfall, homeroom evenness, subject scatter. A best load of 4
                ' against a new load of 3 wins at once, whatever the other metrics are.
                If bothOk Then
                    ' 담임 편차 목표를 둘 다 만족하면 전담부하편차를 최우선으로 비교
                    If load < bestLoad - 0.0001 Then
                        better = True
                    ElseIf Math.Abs(load - bestLoad) <= 0.0001 Then
                        If spread < bestSpread - 0.0001 Then
                            better = True
                        ElseIf spread <= bestSpread + 편차동률허용 Then
                            If bund < bestBundle - 0.0001 Then
                                better = True
                            ElseIf Math.Abs(bund - bestBundle) <= 0.0001 Then
                                If band < bestBand - 0.0001 Then
                                    better = True
                                ElseIf Math.Abs(band - bestBand) <= 0.0001 Then
                                    If seq < bestGroup - 0.0001 Then
                                        better = True
                                    ElseIf Math.Abs(seq - bestGroup) <= 0.0001 AndAlso scat < bestScat - 0.0001 Then
                                        better = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    ' 담임편차가 아직 목표를 만족 못 할 때는 담임편차·묶음벌점을 전담부하보다 먼저 비교
                    If spread < bestSpread - 0.0001 Then
                        ' Reached when spread drops by more than 0.0001. While the target is
                        ' unmet, the later tiebreaks run in the order bundle penalty, teacher
                        ' load, band shortfall, homeroom evenness, subject scatter.
                        better = True
                    ElseIf spread <= bestSpread + 편차동률허용 Then
                        If bund < bestBundle - 0.0001 Then
                            better = True
                        ElseIf Math.Abs(bund - bestBundle) <= 0.0001 Then
                            If load < bestLoad - 0.0001 Then
                                better = True
                            ElseIf Math.Abs(load - bestLoad) <= 0.0001 Then
                                If band < bestBand - 0.0001 Then
                                    better = True
                                ElseIf Math.Abs(band - bestBand) <= 0.0001 Then
                                    If seq < bestGroup - 0.0001 Then
                                        better = True
                                    ElseIf Math.Abs(seq - bestGroup) <= 0.0001 AndAlso scat < bestScat - 0.0001 Then
                                        better = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                If better Then
                    bestBand = band
                    ' In the unmet branch a pass can win on a later metric with a spread up to
                    ' 편차동률허용 worse, so the minimum is kept; otherwise the spread bar could creep
                    ' up by that amount with each accepted pass.
                    bestSpread = If(bothOk, spread, Math.Min(bestSpread, spread))
                    bestBundle = bund
                    bestLoad = load
                    bestGroup = seq
                    bestScat = scat
                    ' Deep copies the maps so that later passes, which replace and refill
                    ' HoursMap, cannot alter the saved best.
                    bestSnap = SnapshotMaps(teachers)
                    ' Stops early when every metric except teacher load is zero.
                    If bestBand <= 0.0001 AndAlso bestSpread <= 0.0001 AndAlso bestBundle <= 0.0001 _
                         AndAlso bestGroup <= 0.0001 AndAlso bestScat <= 0.0001 Then Exit For
                End If
            Next

            '  최적 스냅샷 복구
            If bestSnap IsNot Nothing Then
                ' bestSnap holds one map per teacher in the same order, so index i lines up with
                ' teachers(i).
                For i = 0 To teachers.Count - 1
                    teachers(i).HoursMap = bestSnap(i)
                Next
            End If

            For Each t In teachers
                ' Grades is rebuilt from the final triples and sorted ascending, for every row
                ' including kept ones.
                Dim grades = New HashSet(Of Integer)()
                For Each tri In t.GetHourTriples()
                    grades.Add(tri.Item2)
                Next
                t.Grades = grades.OrderBy(Function(x) x).ToList()
            Next

            For i = 0 To teachers.Count - 1
                ' Only pool teachers get Subjects replaced by the subjects they ended up holding;
                ' fixed-list and own-list teachers keep their lists even if some entries got no
                ' hours.
                If poolTeacher(i) Then
                    teachers(i).Subjects = New List(Of String)(teachers(i).HoursMap.Keys)
                End If
            Next
            Return teachers
        End Function

        ' ── AI배정 내부 도우미 ──────────────────────────────
        Private Sub GreedyPass(teachers As List(Of TeacherAlloc), classMap As Dictionary(Of Integer, Integer),
                               grades As List(Of Integer), pool As String(), poolTeacher As Boolean(), tol As Integer,
                               rnd As Random, Optional keepIdx As Boolean() = Nothing,
                               Optional 제약 As 배정제약 = Nothing, Optional 전형모드 As Boolean = False)
            ' Repeatedly applies one improving (teacher, subject, grade, hours) move until no move
            ' lowers the homeroom spread, or at equal spread lowers the band shortfall. Each
            ' accepted move adds its subject|grade key to keepSet, so each key is used at most
            ' once and the loop ends.
            If 제약 Is Nothing Then 제약 = New 배정제약()

            ' ★유지★ 슬롯의 전담(학년, 과목) 조합을 배정 슬롯에 알려 중복 배정 차단
            Dim keepSet As New HashSet(Of String)()
            ' Kept teachers' existing pairs are marked as taken, so no other teacher duplicates
            ' them.
            If keepIdx IsNot Nothing Then
                For ti = 0 To teachers.Count - 1
                    If ti < keepIdx.Length AndAlso keepIdx(ti) Then
                        For Each tri In teachers(ti).GetHourTriples()
                            keepSet.Add(tri.Item1 & "|" & tri.Item2)
                        Next
                    End If
                Next
            End If

            While True
                Dim band = BandShortfall(teachers, classMap, tol)
                Dim spread = 담임실수업편차(teachers, classMap)
                ' Recomputed every round, because each accepted move lowers the remaining homeroom
                ' hours of its grade.
                Dim target = 담임실수업맵(teachers)

                ' ▶ 전형모드: 이미 어느 교사에게든 배정된 과목 목록 수집
                Dim outsourced As HashSet(Of String) = Nothing
                ' In 전형모드, the set of subjects already held by any teacher feeds the +4 term
                ' below; this set ignores case, unlike keepSet.
                If 전형모드 Then
                    outsourced = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                    For Each t2 In teachers
                        If t2 Is Nothing Then Continue For
                        If t2.HoursMap Is Nothing Then Continue For
                        For Each sk As String In t2.HoursMap.Keys
                            outsourced.Add(sk)
                        Next
                    Next
                End If

                ' Tuple fields: teacher index, subject, grade, hours to add, band shortfall after,
                ' spread after, rank.
                Dim candidates As New List(Of Tuple(Of Integer, String, Integer, Integer, Double, Double, Integer))
                For i = 0 To teachers.Count - 1
                    Dim t = teachers(i)
                    If keepIdx IsNot Nothing AndAlso i < keepIdx.Length AndAlso keepIdx(i) Then Continue For          ' 유지 슬롯 건너뜀

                    ' Pool teachers try every pool subject; the others try only their own
                    ' Subjects.
                    Dim tsubj As IEnumerable(Of String) = If(poolTeacher(i), pool, t.Subjects)
                    If tsubj Is Nothing Then Continue For
                    Dim limitTeach As HashSet(Of Integer) = Nothing
                    제약.찾기값(제약.GradesLimit, t, limitTeach)

                    For Each subj In tsubj
                        If String.IsNullOrWhiteSpace(subj) Then Continue For
                        If 제약.SubjectForbid.Contains(subj) Then Continue For
                        ' A teacher may add grades to a subject already held, but may hold at most
                        ' two subjects.
                        If Not t.HoursMap.ContainsKey(subj) AndAlso t.HoursMap.Count >= 2 Then Continue For ' 교사당 과목 최대 2개

                        For Each g In grades
                            ' 허용학년 제한
                            If limitTeach IsNot Nothing AndAlso limitTeach.Count > 0 AndAlso Not limitTeach.Contains(g) Then Continue For
                            ' 창체/통합은 1,2학년에만 배정
                            If (IsChangche(subj) OrElse IsTonghap(subj)) AndAlso g > 2 Then Continue For
                            Dim keyPair As String = subj & "|" & g

                            ' 이미 배정(유지 슬롯 포함)된 과목·학년이면 후보 제외
                            If keepSet.Contains(keyPair) Then Continue For
                            ' Zero weekly hours, for example a subject absent from both
                            ' JeondamRule and the grade's table, skips the grade.
                            Dim fullPer As Integer = 주당시수(subj, g)
                            If fullPer <= 0 Then Continue For

                            '  창체/통합은 1시간·2시간 단위로, 그 외 과목은 주당시수 전체 또는
                            '   (3시간 이상이면) 1시간 적게 배정하는 후보를 만든다.
                            Dim dueIsTot As Boolean = IsChangche(subj) OrElse IsTonghap(subj)

                            ' Grouped subjects try 1 and 2 hours. Other subjects try the full
                            ' weekly hours and, when that is 3 or more, one hour less, so a full
                            ' value of 3 gives options 3 and 2.
                            Dim phases As New List(Of Integer)
                            If dueIsTot Then
                                phases.Add(1)
                                phases.Add(2)
                            Else
                                phases.Add(fullPer)
                                If fullPer >= 3 Then phases.Add(fullPer - 1)
                            End If

                            For Each firstHalf In phases
                                ' ▶ 배정 후 담임 실수업이 음수가 되면 해당 후보는 폐기
                                If target(g) - firstHalf < -0.0001 Then Continue For

                                ' Trial move: the hours are added, measured, then removed, and
                                ' every path out removes them again, so HoursMap is unchanged
                                ' after the loop.
                                AddHours(t, subj, g, firstHalf)

                                ' ▷ 교사 주당 합이 25시간을 넘으면 즉시 폐기
                                If 교사주당Alloc(t, classMap) > 25 Then
                                    ' Going over 25 weekly hours, counted with BanMap overrides,
                                    ' discards this option.
                                    RemoveHours(t, subj, g)
                                    Continue For
                                End If

                                Dim bandAfter = BandShortfall(teachers, classMap, tol)
                                Dim spreadAfter = 담임실수업편차(teachers, classMap)
                                ' Number of subjects held after the move, minus one: 0 when this
                                ' stays the teacher's only subject, 1 when it becomes a second.
                                Dim postLen As Integer = Math.Max(0, t.HoursMap.Count - 1)
                                ' Removal also drops the subject key once its last grade goes,
                                ' which is why postLen is read before this call.
                                RemoveHours(t, subj, g)
                                ' 창체/통합은 배정 시수, 그 외는 주당시수 중 남는 시수
                                Dim myPick As Integer = If(dueIsTot, firstHalf, fullPer - firstHalf)

                                ' ── 전형모드: 다른 교사가 이미 맡은 과목이면 +4, 학년 간격이 2 이상이면 +간격, 같은 학년군이면 -1 ──
                                Dim teachBonus As Integer = 0
                                ' Bonus example: a teacher holding grade 3 with candidate grade 6
                                ' has distance 3, so +3 with no shared pair gives bonus 3;
                                ' candidate grade 4 has distance 1 and shares the 3-4 pair, so -1
                                ' is clamped to 0. The +4 applies only to a subject new to this
                                ' teacher that another teacher already holds.
                                If 전형모드 Then
                                    If Not t.HoursMap.ContainsKey(subj) AndAlso outsourced IsNot Nothing AndAlso outsourced.Contains(subj) Then
                                        teachBonus += 4
                                    End If
                                    Dim myG As New List(Of Integer)
                                    For Each gk In t.HoursMap
                                        For Each gx In gk.Value.Keys
                                            If Not myG.Contains(gx) Then myG.Add(gx)
                                        Next
                                    Next
                                    If myG.Count > 0 Then
                                        Dim minD As Integer = 99
                                        Dim hasNb As Boolean = False
                                        For Each gx In myG
                                            minD = Math.Min(minD, Math.Abs(g - gx))
                                            ' Integer division maps grades 1-2, 3-4 and 5-6 to
                                            ' pairs 0, 1 and 2.
                                            If ((gx - 1) \ 2 = (g - 1) \ 2) Then hasNb = True
                                        Next
                                        If minD >= 2 Then teachBonus += minD
                                        If hasNb Then teachBonus -= 1
                                        If teachBonus < 0 Then teachBonus = 0
                                    End If
                                End If

                                ' 후보 순위: 과목 수 → 전형모드 가감점 → 과목 우선순위 → 남는 시수
                                Dim rank As Integer = postLen * 1000000 + teachBonus * 100000 + SubjectPriority(subj) * 10000 + myPick
                                ' Only moves that lower the spread, or keep it equal and lower the
                                ' band shortfall, become candidates.
                                If spreadAfter < spread - 0.0001 OrElse (Math.Abs(spreadAfter - spread) <= 0.0001 AndAlso bandAfter < band - 0.0001) Then
                                    candidates.Add(Tuple.Create(i, subj, g, firstHalf, bandAfter, spreadAfter, rank))
                                End If
                            Next
                        Next
                    Next
                Next

                If candidates.Count = 0 Then Exit While

                ' Sorts ascending by spread after, then band shortfall after, then rank.
                candidates.Sort(Function(a, b)
                                    If Math.Abs(a.Item6 - b.Item6) > 0.0001 Then
                                        Return a.Item6.CompareTo(b.Item6)
                                    ElseIf Math.Abs(a.Item5 - b.Item5) > 0.0001 Then
                                        Return a.Item5.CompareTo(b.Item5)
                                    Else
                                        Return a.Item7.CompareTo(b.Item7)
                                    End If
                                End Function)
                ' A random choice among the best four sends each pass down a different path; a
                ' single candidate is always picked.
                Dim topN = Math.Min(4, candidates.Count)
                Dim pick = candidates(rnd.Next(topN))
                AddHours(teachers(pick.Item1), pick.Item2, pick.Item3, pick.Item4)
                ' 이미 배정된 과목·학년 재배정 방지
                keepSet.Add(pick.Item2 & "|" & pick.Item3)
            End While
        End Sub

        ''' <summary>
        ''' 과목 우선순위:
        '''   0 영어, 1 과학, 2 체육, 3 도덕, 4 음악, 5 실과, 6 미술, 7 통합(즐생·바른·슬기), 8 기타, 9 창체
        ''' </summary>
        Public Function SubjectPriority(subj As String) As Integer
            ' Checked before the code switch because none of these codes appear in it and would
            ' otherwise fall to 8.
            If IsChangche(subj) Then Return 9  ' 창체(자율/동아리/진로/종합/창체)
            Select Case SubjectCatalog.NameToCode(If(subj, "").Trim())
                Case "영" : Return 0
                Case "과" : Return 1
                Case "체" : Return 2
                Case "도" : Return 3
                Case "음" : Return 4
                Case "실" : Return 5
                Case "미" : Return 6
                Case "바", "슬", "즐", "통" : Return 7   ' 바른/슬기/즐생/통합
                Case Else : Return 8
            End Select
        End Function

        ''' <summary>
        ''' True for names whose code is one of the four that 과목코드로 folds into 통.
        ''' </summary>
        Private Function IsTonghap(subj As String) As Boolean
            Dim c = SubjectCatalog.NameToCode(If(subj, "").Trim())
            Return c = "즐" OrElse c = "바" OrElse c = "슬" OrElse c = "통"
        End Function

        ''' <summary>
        ''' True for names whose code 과목코드로 folds into 창, or that are coded 창 directly.
        ''' </summary>
        Private Function IsChangche(subj As String) As Boolean
            Dim c = SubjectCatalog.NameToCode(If(subj, "").Trim())
            Return c = "자" OrElse c = "동" OrElse c = "진" OrElse c = "종" OrElse c = "창"
        End Function

        ''' <summary>
        ''' 여러 교사에게 나뉘어 배정된 과목 수
        ''' </summary>
        Public Function 쪼개진과목수(teachers As IEnumerable(Of TeacherAlloc)) As Integer
            ' Subject keys compare without regard to case; teachers are told apart by Slot|Name,
            ' so two rows with identical Slot and Name count as one.
            Dim seenByVariety As New Dictionary(Of String, HashSet(Of String))(StringComparer.OrdinalIgnoreCase)
            If teachers IsNot Nothing Then
                For Each t In teachers
                    If t Is Nothing Then Continue For
                    For Each tri In t.GetHourTriples()
                        If Not seenByVariety.ContainsKey(tri.Item1) Then seenByVariety(tri.Item1) = New HashSet(Of String)()
                        seenByVariety(tri.Item1).Add((t.Slot & "|" & t.Name))
                    Next
                Next
            End If
            ' 2명 이상 다른 교사에게 배정된 과목
            Return seenByVariety.Values.Where(Function(x) x.Count >= 2).Count()
        End Function

        ''' <summary>
        ''' 맡은 학년 사이에 2 이상 떨어진 간격이 있는 교사 수
        ''' </summary>
        Public Function 비인접조합수(teachers As IEnumerable(Of TeacherAlloc)) As Integer
            Dim count As Integer = 0
            If teachers Is Nothing Then Return 0
            For Each t In teachers
                If t Is Nothing Then Continue For
                Dim byTeacher As New SortedSet(Of Integer)
                For Each tri In t.GetHourTriples()
                    byTeacher.Add(tri.Item2)
                Next
                Dim lst = byTeacher.ToList()
                For i = 0 To lst.Count - 2
                    ' Stops at the first gap of 2 or more, so each teacher is counted at most
                    ' once; grades {2, 5} count, while {3, 4} do not.
                    If lst(i + 1) - lst(i) >= 2 Then count += 1 : Exit For
                Next
            Next
            Return count
        End Function

        ''' <summary>
        ''' 배정품질 평가 벌점(묶음벌점).
        '''  ▷ 교사 내 인접 학년 간격이 2 이상이면 간격 × 벌점_학년거리        → 같은 학년끼리 묶음 배정
        '''  ▷ 1-2 / 3-4 / 5-6 학년군 묶음 보너스  (가점_학년군 만큼 차감)
        '''  ▷ 같은 과목이 여러 교사에게 나뉜 건수 × 벌점_과목쪼개기              → 과목마다 세트로 배정
        ''' </summary>
        Public Function 묶음벌점(teachers As IEnumerable(Of TeacherAlloc)) As Double
            ' Sums, over teachers, max(0, gap penalty - block bonus), plus the split-subject
            ' penalties. Grades {1,3,6} have gaps 2 and 3, giving (2+3) × 0.3 = 1.5, while {3,4}
            ' gives 0 - 0.2, floored to 0.
            Dim pen As Double = 0
            ' Filled across all teachers, so the split count sees every holder of a subject.
            Dim byVariety As New Dictionary(Of String, HashSet(Of String))(StringComparer.OrdinalIgnoreCase)

            If teachers Is Nothing Then Return 0
            For Each t In teachers
                If t Is Nothing Then Continue For
                Dim byTeacher As New SortedSet(Of Integer)
                For Each tri In t.GetHourTriples()
                    byTeacher.Add(tri.Item2)      ' SortedSet<int>로 오름차순 보장
                    If Not byVariety.ContainsKey(tri.Item1) Then byVariety(tri.Item1) = New HashSet(Of String)()
                    byVariety(tri.Item1).Add((t.Slot & "|" & t.Name))
                Next
                Dim gradesList As List(Of Integer) = byTeacher.ToList()
                ' 학년거리 벌점 (간격 2 이상부터)
                Dim dpen As Double = 0
                For i = 0 To gradesList.Count - 2
                    Dim d = gradesList(i + 1) - gradesList(i)
                    If d >= 2 Then dpen += d * 벌점_학년거리
                Next
                ' 학년군 묶음 가점
                Dim blocks As Integer()() = {New Integer() {1, 2}, New Integer() {3, 4}, New Integer() {5, 6}}
                For Each blk In blocks
                    If byTeacher.Contains(blk(0)) AndAlso byTeacher.Contains(blk(1)) Then dpen -= 가점_학년군
                Next
                ' Flooring per teacher keeps one teacher's block bonus from cancelling another
                ' teacher's gap penalties.
                pen += Math.Max(0, dpen)
            Next

            ' 같은과목 쪼개짐 벌점: "한 과목이 서로 다른 교사에게 배정된 건수 - 1"만큼 벌점
            '   예) 도: 3반→교사A, 2반→교사B 이면 벌점 1
            For Each kv In byVariety
                ' For example, 도 held by three distinct Slot|Name keys adds 2 × 벌점_과목쪼개기 = 2.
                If kv.Value.Count >= 2 Then pen += (kv.Value.Count - 1) * 벌점_과목쪼개기
            Next
            Return pen
        End Function

        ' — 과목 다양도: 교사별 (맡은 과목 수 - 1)의 합
        Private Function SubjectScatter(teachers As IEnumerable(Of TeacherAlloc)) As Double
            ' Counts only subjects whose grade map is non-empty: a teacher with two subjects adds
            ' 1, and one with one or none adds 0. AI배정 uses this as its final tiebreak.
            Dim scatter As Double = 0
            If teachers Is Nothing Then Return 0
            For Each t In teachers
                If t Is Nothing OrElse t.HoursMap Is Nothing Then Continue For
                Dim vc As Integer = 0
                For Each kv In t.HoursMap
                    If kv.Value IsNot Nothing AndAlso kv.Value.Count > 0 Then vc += 1
                Next
                If vc > 1 Then scatter += (vc - 1)
            Next
            Return scatter
        End Function

        ''' <summary>
        ''' Copies each teacher's HoursMap two levels deep into a list aligned with teachers by
        ''' index; a Nothing HoursMap becomes an empty map.
        ''' </summary>
        Private Function SnapshotMaps(teachers As List(Of TeacherAlloc)) As List(Of Dictionary(Of String, Dictionary(Of Integer, Integer)))
            Dim result As New List(Of Dictionary(Of String, Dictionary(Of Integer, Integer)))
            For Each t In teachers
                Dim m As New Dictionary(Of String, Dictionary(Of Integer, Integer))
                If t.HoursMap IsNot Nothing Then
                    For Each kv In t.HoursMap
                        m(kv.Key) = New Dictionary(Of Integer, Integer)(kv.Value)
                    Next
                End If
                result.Add(m)
            Next
            Return result
        End Function

        ''' <summary>
        ''' Sums each teacher's deviation from target beyond tol, counting over and under alike; a
        ''' target of 0 or less counts as 20. With target 20 and tol 2, a load of 16 adds 2 and a
        ''' load of 21 adds 0.
        ''' </summary>
        Private Function BandShortfall(teachers As IEnumerable(Of TeacherAlloc), classMap As Dictionary(Of Integer, Integer), tol As Integer) As Double
            Dim total As Double = 0
            If teachers Is Nothing Then Return 0
            For Each t In teachers
                If t Is Nothing Then Continue For
                Dim tgt = If(t.Target > 0, t.Target, 20)
                Dim shortfall = Math.Abs(교사주당Alloc(t, classMap) - tgt)
                If shortfall > tol Then total += (shortfall - tol)
            Next
            Return total
        End Function

        Private Function TotalShortfall(teachers As IEnumerable(Of TeacherAlloc), classMap As Dictionary(Of Integer, Integer)) As Double
            Dim sum As Double = 0
            If teachers Is Nothing Then Return 0
            For Each t In teachers
                If t Is Nothing Then Continue For
                Dim tgt = If(t.Target > 0, t.Target, 20)
                sum += Math.Abs(교사주당Alloc(t, classMap) - tgt)
            Next
            Return sum
        End Function

        Private Sub AddHours(t As TeacherAlloc, s As String, g As Integer, per As Integer,
                             Optional 반들 As List(Of Integer) = Nothing, Optional 학년반수 As Integer = 0)
            ' Creates any missing levels, then overwrites earlier hours for this subject and
            ' grade.
            If t.HoursMap Is Nothing Then t.HoursMap = New Dictionary(Of String, Dictionary(Of Integer, Integer))
            If Not t.HoursMap.ContainsKey(s) Then t.HoursMap(s) = New Dictionary(Of Integer, Integer)
            t.HoursMap(s)(g) = per

            '  반 선택이 일부 반뿐이면 1~학년반수 맵 생성 → 선택된 반만 시수 부여(나머지 0)
            '  그 외(전체 반 배정)는 이 학년 BanMap 해제
            If 반들 IsNot Nothing AndAlso 학년반수 > 0 AndAlso 반들.Count < 학년반수 Then
                ' Partial class selection example: 4 classes, selected {1, 3}, per 2 gives {1:2,
                ' 2:0, 3:2, 4:0}, and 교사주당Alloc then sums 4 for that grade. Class numbers outside
                ' 1..학년반수 are ignored.
                If t.BanMap Is Nothing Then t.BanMap = New Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer)))
                If Not t.BanMap.ContainsKey(s) Then t.BanMap(s) = New Dictionary(Of Integer, Dictionary(Of Integer, Integer))
                Dim 반맵 As New Dictionary(Of Integer, Integer)
                For 번호 = 1 To 학년반수
                    반맵(번호) = 0
                Next
                For Each bn In 반들
                    If bn >= 1 AndAlso bn <= 학년반수 Then 반맵(bn) = per
                Next
                t.BanMap(s)(g) = 반맵
            ElseIf t.BanMap IsNot Nothing AndAlso t.BanMap.ContainsKey(s) Then
                ' 전체 반 배정 → 이 학년 BanMap 해제
                t.BanMap(s).Remove(g)
            End If
        End Sub

        ''' <summary>
        ''' Reverses AddHours by clearing both the class override and the hours for this subject and
        ''' grade. Emptied subject entries are dropped, so HoursMap.Count and BanMap reflect only
        ''' subjects still held; the two-subject cap in GreedyPass relies on this.
        ''' </summary>
        Private Sub RemoveHours(t As TeacherAlloc, s As String, g As Integer)
            If t.BanMap IsNot Nothing AndAlso t.BanMap.ContainsKey(s) Then
                t.BanMap(s).Remove(g)
                If t.BanMap(s).Count = 0 Then t.BanMap.Remove(s)
            End If
            If t.HoursMap Is Nothing OrElse Not t.HoursMap.ContainsKey(s) Then Return
            t.HoursMap(s).Remove(g)
            If t.HoursMap(s).Count = 0 Then t.HoursMap.Remove(s)
        End Sub

    End Module

End Namespace
