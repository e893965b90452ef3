Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Jeondam
''' <summary>
''' [전담 기본시간표] 자동 짜기 엔진.
'''  - 줄배정: 전담 명부(tuk_teacher) → 선생님×과목 줄(슬롯)
'''  - 재료모으기: 208 배당표(tuk_teacher2)의 반별 주당 시수(목표), 이미 짠 칸(tuk_plan),
'''    특별실 수용(tuk_class), 학년별 요일 교시 수(울타리), 기본 특별실
'''  - 짜기: 목표를 요일·교시 칸에 놓는다. 선생님·학반·특별실이 겹치지 않고, 특별실 수용과
'''    학년 울타리, 옵션(시작~끝 교시, 두 시간 잇달아)을 지킨다. 못 놓은 것은 까닭과 함께 돌려준다.
'''  요일은 0(월)~4(금), 교시는 1부터.
''' </summary>
Public Module JeondamAutoPlan

    ''' <summary>
    ''' Maps a weekday index 0 to 4 to its one-character label; 칸.ToString, 칸판정, 방때문에빈시간 and 겹침검사
    ''' index it with 요일.
    ''' </summary>
    Private ReadOnly 요일글 As String = "월화수목금"

    ''' <summary>
    ''' A teacher×subject line. 줄배정 numbers 슬롯 consecutively from 0, and 재료모으기 derives it from the
    ''' 208 row number.
    ''' </summary>
    Public Class 줄정보
        Public 슬롯 As Integer
        Public 교사id As String = ""
        Public 교사명 As String = ""
        Public 과목 As String = ""
    End Class

    ''' <summary>
    ''' The weekly hours that one line owes one class. 재료모으기 shares a single 줄 object among all the
    ''' targets read from the same 208 row.
    ''' </summary>
    Public Class 목표
        Public 줄 As 줄정보
        Public 학년 As Integer
        Public 반 As Integer
        Public 시수 As Integer

        Public ReadOnly Property Name As String
            Get
                Return If(줄 Is Nothing, "", 줄.교사명)
            End Get
        End Property

        Public ReadOnly Property 과목 As String
            Get
                Return If(줄 Is Nothing, "", 줄.과목)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One placed lesson. 요일 runs 0 to 4 and 교시 starts at 1. A 특별실 of "" or "." means no room, and
    ''' room checks skip it.
    ''' </summary>
    Public Class 칸
        Public 교사id As String = ""
        Public 요일 As Integer
        Public 교시 As Integer
        Public 과목 As String = ""
        Public 학년 As Integer
        Public 반 As Integer
        Public 특별실 As String = ""

        Public Overrides Function ToString() As String
            ' A weekday outside 0 to 4 is printed as a number. For example, 요일 2, 교시 3, 음악, class
            ' 3-1 in 음악실 gives "수3 음악3-1(음악실)".
            Dim 요 = If(요일 >= 0 AndAlso 요일 < 5, 요일글(요일).ToString(), CStr(요일))
            Return 요 & 교시 & " " & 과목 & 학년 & "-" & 반 & If(If(특별실, "") <> "", "(" & 특별실 & ")", "")
        End Function
    End Class

    ''' <summary>
    ''' Filled by 재료모으기. 방수용 is keyed by room name, 울타리 maps a grade to five per-weekday period
    ''' limits, 기본방 is keyed "id|과목", 반목록 maps a grade to class numbers in column order, and 말
    ''' collects messages for the user.
    ''' </summary>
    Public Class 재료
        Public 목표들 As New List(Of 목표)
        Public 기존 As New List(Of 칸)
        Public 방수용 As New Dictionary(Of String, Integer)
        Public 울타리 As New Dictionary(Of Integer, Integer())
        Public 기본방 As New Dictionary(Of String, String)(StringComparer.Ordinal)
        Public 반목록 As New Dictionary(Of Integer, List(Of Integer))
        Public 말 As New List(Of String)
    End Class

    Public Class 결과
        Public 놓음 As New List(Of 칸)
        Public 못놓음 As New List(Of String)
        Public 채운시수 As Integer
    End Class

    ''' <summary>
    ''' 가능 stays False unless every check passes, and 까닭 then holds the first failing reason.
    ''' </summary>
    Public Class 판정
        Public 가능 As Boolean
        Public 까닭 As String = ""
    End Class

    Public Class 미리보기
        Public 대상id As String = ""
        Public 대상과목 As String = ""
    End Class

    Public Class 짜기옵션
        Public 시작교시 As Integer = 1
        Public 끝교시 As Integer = 5
        Public 두시간잇달아 As Boolean = False
        Public 연간맞춤 As Boolean = False

        Public Shared Function 기본() As 짜기옵션
            Return New 짜기옵션()
        End Function
    End Class

    ''' <summary>"국어, 음악" → {"국어", "음악"}. 빈 것·겹친 것은 뺀다.</summary>
    Public Function 과목쪼개기(subj As String) As List(Of String)
        ' Keeps first-seen order. A Nothing input yields an empty list.
        Dim out As New List(Of String)
        For Each s In If(subj, "").Split(","c)
            Dim t = s.Trim()
            If t <> "" AndAlso Not out.Contains(t) Then out.Add(t)
        Next
        Return out
    End Function

    ''' <summary>
    ''' 명부 줄(id, name, subjects) → 선생님×과목 줄. 명부 차례대로 한 선생님의 과목 줄을 잇달아 슬롯 0부터
    ''' 놓는다(208 표의 계획행 3+슬롯×2). 최대를 넘는 줄은 빠진다.
    ''' </summary>
    Public Function 줄배정(tukList As List(Of Dictionary(Of String, String)), 최대 As Integer) As List(Of 줄정보)
        ' 슬롯 is always out.Count, so slots stay consecutive. Rows with a blank id or name use no
        ' slot. For example, with 최대 3, "국어, 음악" for one teacher then "체육, 과학" for the next gives
        ' slots 0 and 1, then 2 for 체육, and 과학 is dropped.
        Dim out As New List(Of 줄정보)
        If tukList Is Nothing Then Return out
        For Each r In tukList
            Dim id = 값(r, "id").Trim(), nm = 값(r, "name").Trim()
            If id = "" OrElse nm = "" Then Continue For
            For Each s In 과목쪼개기(값(r, "subjects"))
                If out.Count >= 최대 Then Return out
                out.Add(New 줄정보 With {.슬롯 = out.Count, .교사id = id, .교사명 = nm, .과목 = s})
            Next
        Next
        Return out
    End Function

    ''' <summary>"A-교사" → 0 … "T-교사" → 19. 글자가 A~T가 아니면 -1.</summary>
    Public Function 아이디자리(id As String) As Integer
        ' Only the first character counts, case-insensitively: "c-x" gives 2, while "Z…" or ""
        ' gives -1.
        Dim s = If(id, "").Trim()
        If s = "" Then Return -1
        Dim c = Char.ToUpper(s(0))
        Return If(c >= "A"c AndAlso c <= "T"c, AscW(c) - AscW("A"c), -1)
    End Function

    ''' <summary>
    ''' 한 학기 짜기 재료. 학기분리=True면 그 학기 배당표만 쓰고, False면 그 학기 배당이 비었을 때
    ''' 서버가 돌려준 다른 학기 배당이나 다른 학기 배당표를 쓴다.
    ''' </summary>
    Public Function 재료모으기(sido As String, school As String, yr As String, hakki As String, 학기분리 As Boolean) As 재료
        ' 반목록 is read first because targets turn a column position into a class number through it.
        ' Any exception ends gathering early, keeps what was already collected and adds a message
        ' to 말.
        Dim m As New 재료
        Try
            m.반목록 = JeondamAllocSync.반목록읽기(sido, school)
            Dim 명부 = EduApiClient.TukTeacherLoad(sido, school, yr)
            ' Continues with an empty roster, so 208 targets can still be read, and their names
            ' then come from the row's jname.
            If 명부 Is Nothing Then m.말.Add("전담 명부를 읽지 못했습니다.") : 명부 = New List(Of Dictionary(Of String, String))
            Dim 이름 As New Dictionary(Of String, String)(StringComparer.Ordinal)
            For Each r In 명부
                Dim id = 값(r, "id").Trim()
                If id = "" Then Continue For
                이름(id) = 값(r, "name").Trim()
                Dim 과목들 = 과목쪼개기(값(r, "subjects"))
                ' Rooms are "|"-separated and parallel to the subjects. For example, subjects "과학,
                ' 음악" with rooms "과학실|" set 기본방 only for "id|과학".
                Dim 방들 = 값(r, "room").Split("|"c)
                For j = 0 To 과목들.Count - 1
                    Dim 방 = If(j < 방들.Length, 방들(j).Trim(), "")
                    If 방 <> "" Then m.기본방(id & "|" & 과목들(j)) = 방
                Next
            Next

            ' 배당 목표 — 208 표(num 3~41 홀수 줄, sisu 95칸 = 학년 6 × 15칸, 칸 차례 = 반 차례)
            Dim 줄들 = 배당줄읽기(sido, school, yr, hakki, 학기분리, m)
            For Each rw In 줄들
                Dim num = 0
                Integer.TryParse(값(rw, "num"), num)
                Dim id = 값(rw, "id").Trim(), 과목 = 값(rw, "subject").Trim()
                If id = "" OrElse 과목 = "" Then Continue For
                ' 배당줄읽기 guarantees an odd num from 3 to 41, so the slot is (num-3)\2: 3 gives 0, 5
                ' gives 1 and 41 gives 19.
                Dim 줄 As New 줄정보 With {.슬롯 = (num - 3) \ 2, .교사id = id, .과목 = 과목,
                                         .교사명 = If(이름.ContainsKey(id), 이름(id), 값(rw, "jname").Trim())}
                ' At most 90 cells are read. Cell i belongs to grade i\학년당칸+1 at position i Mod
                ' 학년당칸, which picks that entry of the grade's class list.
                Dim 칸들 = 값(rw, "sisu").Split(ChrW(2))
                For i = 0 To Math.Min(칸들.Length, 90) - 1
                    Dim h = 0
                    ' Blank, non-numeric, zero or negative hours add no target. A position past
                    ' the grade's class list is also skipped.
                    If Not Integer.TryParse(칸들(i).Trim(), h) OrElse h <= 0 Then Continue For
                    Dim g = i \ JeondamAllocSync.학년당칸 + 1, p = i Mod JeondamAllocSync.학년당칸
                    If Not m.반목록.ContainsKey(g) OrElse p >= m.반목록(g).Count Then Continue For
                    m.목표들.Add(New 목표 With {.줄 = 줄, .학년 = g, .반 = m.반목록(g)(p), .시수 = h})
                Next
            Next
            If m.목표들.Count = 0 Then m.말.Add(hakki & " 배당 시수가 없습니다 — [전담 시간배당]에서 먼저 배당해 208에 올려 주세요.")

            ' 이미 짠 칸 — 선생님마다 tuk_plan(시간은 0부터 → 교시 1부터)
            Dim ids As New List(Of String)(이름.Keys)
            ' Existing plans are loaded for every roster id, plus any target teacher who is
            ' missing from the roster.
            For Each t In m.목표들
                If Not ids.Contains(t.줄.교사id) Then ids.Add(t.줄.교사id)
            Next
            For Each id In ids
                Dim plan = EduApiClient.TukPlanLoad(sido, school, yr, hakki, id)
                If plan Is Nothing Then Continue For
                For Each p In plan
                    ' Only leading digits are read. Stored time is 0-based, so time "2" becomes 교시
                    ' 3. A row with a day outside 0 to 4, a negative time, or a grade or class of
                    ' 0 is ignored.
                    Dim d = 앞숫자(값(p, "day"), -1), tm = 앞숫자(값(p, "time"), -1)
                    Dim g = 앞숫자(값(p, "grade"), 0), b = 앞숫자(값(p, "cls"), 0)
                    If d < 0 OrElse d > 4 OrElse tm < 0 OrElse g <= 0 OrElse b <= 0 Then Continue For
                    m.기존.Add(New 칸 With {.교사id = id, .요일 = d, .교시 = tm + 1, .과목 = 값(p, "subject").Trim(),
                                           .학년 = g, .반 = b, .특별실 = 값(p, "room").Trim()})
                Next
            Next
            ' 명부에 방이 없으면 이미 짠 칸에 가장 많이 쓴 방을 기본으로
            For Each grp In m.기존.Where(Function(c) c.특별실 <> "" AndAlso c.특별실 <> ".").GroupBy(Function(c) c.교사id & "|" & c.과목)
                ' Only fills keys the roster left empty. The most-used room wins, and on a tie the
                ' stable sort keeps the room group that appeared first.
                If Not m.기본방.ContainsKey(grp.Key) Then m.기본방(grp.Key) = grp.GroupBy(Function(c) c.특별실).OrderByDescending(Function(x) x.Count()).First().Key
            Next

            ' 특별실 수용(한 시간에 몇 반까지)
            Dim 방목록 = EduApiClient.TukClassLoad(sido, school)
            ' Capacity is at least 1, and a missing or non-numeric count also gives 1.
            If 방목록 IsNot Nothing Then
                For Each r In 방목록
                    Dim nm = 값(r, "name").Trim()
                    If nm <> "" Then m.방수용(nm) = Math.Max(1, 앞숫자(값(r, "count"), 1))
                Next
            End If

            ' 울타리 — 학년별 요일 교시 수(학년 약속, 없으면 기본값)
            For g = 1 To 6
                ' A grade with neither a class list nor any target gets no 울타리, and 칸판정 then
                ' applies no period limit for it.
                If Not m.반목록.ContainsKey(g) AndAlso Not m.목표들.Any(Function(t) t.학년 = g) Then Continue For
                Dim 설정 As Dictionary(Of String, String) = Nothing
                ' A failed settings load is swallowed, and the defaults below take over.
                Try
                    설정 = EduApiClient.GradeSettingLoad(sido, school, yr, g)
                Catch
                End Try
                Dim w(4) As Integer
                For d = 0 To 4
                    ' The fallback order is grade setting, then GradeAgreement.기본값, then 6, capped
                    ' at 8. For example, setting "0" with an unparsable default gives 6, and
                    ' setting "9" gives 8.
                    Dim k = GradeAgreement.교시키(d), v = 0
                    If 설정 IsNot Nothing AndAlso 설정.ContainsKey(k) Then Integer.TryParse(설정(k), v)
                    If v <= 0 Then Integer.TryParse(GradeAgreement.기본값(k, g), v)
                    If v <= 0 Then v = 6
                    w(d) = Math.Min(8, v)
                Next
                m.울타리(g) = w
            Next
        Catch ex As Exception
            ' Returns whatever was gathered before the failure.
            m.말.Add("재료를 읽다 문제가 생겼습니다: " & ex.Message)
        End Try
        Return m
    End Function

    ''' <summary>
    ''' Tries the requested semester, then the other one when not split, and stops at the first
    ''' semester that yields usable rows.
    ''' </summary>
    Private Function 배당줄읽기(sido As String, school As String, yr As String, hakki As String, 학기분리 As Boolean, m As 재료) As List(Of Dictionary(Of String, String))
        Dim out As New List(Of Dictionary(Of String, String))
        Dim 학기들 As New List(Of String) From {hakki}
        ' "1학기" pairs with "2학기"; any other value falls back to "1학기".
        If Not 학기분리 Then 학기들.Add(If(hakki = "1학기", "2학기", "1학기"))
        For Each hk In 학기들
            Dim r = EduApiClient.TukTeacher2Load(sido, school, yr, hk)
            If r Is Nothing OrElse r.Item2 Is Nothing Then Continue For
            ' 서버가 다른 학기 배당을 대신 돌려주면, 학기분리일 때는 쓰지 않는다.
            If 학기분리 AndAlso If(r.Item1, "") <> "" AndAlso r.Item1 <> hakki Then Continue For
            For Each rw In r.Item2
                Dim num = 0
                ' Odd num from 3 to 41 gives 20 rows, matching slots 0 to 19 and the A to T range
                ' of 아이디자리.
                If Not Integer.TryParse(값(rw, "num"), num) OrElse num < 3 OrElse num > 41 OrElse num Mod 2 = 0 Then Continue For
                If 값(rw, "id").Trim() = "" Then Continue For
                out.Add(rw)
            Next
            If out.Count > 0 Then
                ' Tells the user when rows came from a semester other than the one asked for,
                ' whether by fallback or because the server substituted it.
                If hk <> hakki OrElse (If(r.Item1, "") <> "" AndAlso r.Item1 <> hakki) Then m.말.Add(hakki & " 배당이 없어 " & If(If(r.Item1, "") <> "", r.Item1, hk) & " 배당을 씁니다.")
                Exit For
            End If
        Next
        Return out
    End Function

    ''' <summary>
    ''' 한 칸(요일 0~4, 교시 1~)에 목표 한 시간을 놓을 수 있나. 옵션이 Nothing이면 교시 범위는 울타리만 본다.
    ''' </summary>
    Public Function 칸판정(t As 목표, 방 As String, 요일 As Integer, 교시 As Integer, 칸들 As IEnumerable(Of 칸),
                        방수용 As Dictionary(Of String, Integer), 울타리 As Dictionary(Of Integer, Integer()), 옵션 As 짜기옵션) As 판정
        ' The checks run in a fixed order: target, grid range, option range, 울타리, teacher clash,
        ' class clash, room capacity. The first failure returns its reason.
        Dim r As New 판정
        If t Is Nothing OrElse t.줄 Is Nothing Then r.까닭 = "목표가 없습니다." : Return r
        If 요일 < 0 OrElse 요일 > 4 OrElse 교시 < 1 Then r.까닭 = "시간표 밖입니다." : Return r
        Dim 요 = 요일글(요일)
        ' A Nothing option skips this range check, which 방때문에빈시간 relies on.
        If 옵션 IsNot Nothing AndAlso (교시 < 옵션.시작교시 OrElse 교시 > 옵션.끝교시) Then
            r.까닭 = String.Format("{0}~{1}교시 안에서만 짭니다.", 옵션.시작교시, 옵션.끝교시) : Return r
        End If
        If 울타리 IsNot Nothing AndAlso 울타리.ContainsKey(t.학년) Then
            Dim w = 울타리(t.학년)
            ' The limit is per weekday. For example, if grade 1 has 4 periods on Wednesday, then
            ' 교시 5 is refused.
            If w IsNot Nothing AndAlso 요일 < w.Length AndAlso 교시 > w(요일) Then
                r.까닭 = String.Format("{0}학년은 {1}요일 {2}교시까지입니다.", t.학년, 요, w(요일)) : Return r
            End If
        End If
        Dim 쓴방 = 0
        ' Room usage is counted only for a real room, comparing trimmed names ordinally.
        Dim 방있음 = If(방, "").Trim() <> "" AndAlso 방.Trim() <> "."
        If 칸들 IsNot Nothing Then
            For Each c In 칸들
                If c Is Nothing OrElse c.요일 <> 요일 OrElse c.교시 <> 교시 Then Continue For
                ' The teacher clash is tested before the class clash, so when both apply the
                ' teacher reason is reported.
                If c.교사id = t.줄.교사id Then
                    r.까닭 = String.Format("선생님은 {0}{1}교시에 {2} {3}-{4} 수업이 있습니다.", 요, 교시, c.과목, c.학년, c.반) : Return r
                End If
                If c.학년 = t.학년 AndAlso c.반 = t.반 Then
                    r.까닭 = String.Format("{0}-{1}은 {2}{3}교시에 {4} 수업이 있습니다.", t.학년, t.반, 요, 교시, c.과목) : Return r
                End If
                If 방있음 AndAlso String.Equals(If(c.특별실, "").Trim(), 방.Trim(), StringComparison.Ordinal) Then 쓴방 += 1
            Next
        End If
        If 방있음 Then
            Dim 수용 = 방수용몫(방.Trim(), 방수용)
            ' For example, with capacity 2 and two cells already in the room at that time, the
            ' result is refused with "(2/2)".
            If 쓴방 >= 수용 Then
                r.까닭 = String.Format("{0}이(가) {1}{2}교시에 차 있습니다({3}/{4}).", 방.Trim(), 요, 교시, 쓴방, 수용) : Return r
            End If
        End If
        r.가능 = True
        Return r
    End Function

    ''' <summary>
    ''' 목표들을 칸에 놓는다. 이미 있는 칸 중 같은 선생님·과목·학반 칸은 그 목표의 시수로 친다.
    ''' 놓음 = 새로 놓은 칸, 채운시수 = 목표 중 채워진 시간(있던 것 + 새것), 못놓음 = 못 놓은 목표와 까닭.
    ''' </summary>
    Public Function 짜기(목표들 As List(Of 목표), 있는칸 As List(Of 칸), 방수용 As Dictionary(Of String, Integer),
                       울타리 As Dictionary(Of Integer, Integer()), 방표 As Dictionary(Of String, String), 옵션 As 짜기옵션) As 결과
        Dim res As New 결과
        Dim op = If(옵션, 짜기옵션.기본())
        Dim 모든칸 As New List(Of 칸)
        If 있는칸 IsNot Nothing Then 모든칸.AddRange(있는칸.Where(Function(c) c IsNot Nothing))
        ' 끝 is the last period the searches try: the larger of start and end, capped at 8.
        Dim 끝 = Math.Min(8, Math.Max(op.시작교시, op.끝교시))
        If 목표들 Is Nothing Then Return res
        ' 이미 있는 칸은 한 번만 센다 — 같은 학반·과목 목표가 둘이면 앞 목표부터 채운다.
        Dim 센칸 As New HashSet(Of 칸)
        ' Targets are filled in list order, so earlier targets get first pick of both existing
        ' cells and free slots.
        For Each t In 목표들
            If t Is Nothing OrElse t.줄 Is Nothing OrElse t.시수 <= 0 Then Continue For
            Dim 방 = ""
            If 방표 IsNot Nothing AndAlso 방표.ContainsKey(t.줄.교사id & "|" & t.줄.과목) Then 방 = If(방표(t.줄.교사id & "|" & t.줄.과목), "").Trim()
            Dim 있던 = 0
            ' Existing matching cells count toward 시수 only up to its value. For example, with 시수 3
            ' and four matching cells, three are counted and the fourth is left for a later target
            ' of the same class and subject.
            For Each c In 모든칸
                If 있던 >= t.시수 Then Exit For
                If Not 센칸.Contains(c) AndAlso 내칸인가(c, t) Then 센칸.Add(c) : 있던 += 1
            Next
            Dim 남은 = t.시수 - 있던
            Dim 까닭들 As New Dictionary(Of String, Integer)
            ' Pairs are placed first and the remainder goes one hour at a time. If no pair fits,
            ' the single-hour loop places the rest, so hours are not guaranteed to be consecutive.
            If op.두시간잇달아 Then
                Do While 남은 >= 2
                    Dim 자리 = 잇단자리찾기(t, 방, 모든칸, 방수용, 울타리, op, 끝, 까닭들)
                    If 자리 Is Nothing Then Exit Do
                    ' New cells join 모든칸 so that later searches and targets see them as taken.
                    For Each k In 자리
                        모든칸.Add(k) : 센칸.Add(k) : res.놓음.Add(k)
                    Next
                    남은 -= 2
                Loop
            End If
            Do While 남은 > 0
                Dim k = 한자리찾기(t, 방, 모든칸, 방수용, 울타리, op, 끝, 까닭들)
                If k Is Nothing Then Exit Do
                모든칸.Add(k) : 센칸.Add(k) : res.놓음.Add(k)
                남은 -= 1
            Loop
            ' Counts both existing and newly placed hours.
            res.채운시수 += t.시수 - 남은
            If 남은 > 0 Then
                ' Reports the most frequent normalized reason from the searches for this target.
                Dim 까닭 = If(까닭들.Count = 0, "빈 자리가 없습니다.", 까닭들.OrderByDescending(Function(x) x.Value).First().Key)
                res.못놓음.Add(String.Format("{0}-{1} {2} {3}시간 — {4}", t.학년, t.반, t.줄.과목, 남은, 까닭))
            End If
        Next
        Return res
    End Function

    ' 날 고르는 차례: 이 학반에 이 과목이 적은 날 → 선생님 수업이 적은 날 → 월요일부터.
    Private Function 날차례(t As 목표, 칸들 As List(Of 칸)) As List(Of Integer)
        ' Days are ordered by the fewest same-subject cells for this class, then the fewest
        ' lessons for this teacher, then Monday first. For example, with 음악 on Monday and Tuesday
        ' and teacher loads of 3 on Wednesday, 1 on Thursday and 0 on Friday, the order is Friday,
        ' Thursday, Wednesday, Monday, Tuesday.
        Dim 같은과 = Function(d As Integer) 칸들.Where(Function(c) c.요일 = d AndAlso 내칸인가(c, t)).Count()
        Dim 선생님 = Function(d As Integer) 칸들.Where(Function(c) c.요일 = d AndAlso c.교사id = t.줄.교사id).Count()
        Return Enumerable.Range(0, 5).OrderBy(Function(d) 같은과(d)).ThenBy(Function(d) 선생님(d)).ThenBy(Function(d) d).ToList()
    End Function

    ''' <summary>
    ''' Returns the first feasible slot in day order and then ascending period, counting every
    ''' refusal on the way.
    ''' </summary>
    Private Function 한자리찾기(t As 목표, 방 As String, 칸들 As List(Of 칸), 방수용 As Dictionary(Of String, Integer),
                           울타리 As Dictionary(Of Integer, Integer()), op As 짜기옵션, 끝 As Integer, 까닭들 As Dictionary(Of String, Integer)) As 칸
        For Each d In 날차례(t, 칸들)
            For p = Math.Max(1, op.시작교시) To 끝
                Dim j = 칸판정(t, 방, d, p, 칸들, 방수용, 울타리, op)
                If j.가능 Then Return 새칸(t, 방, d, p)
                까닭세기(까닭들, j.까닭)
            Next
        Next
        Return Nothing
    End Function

    Private Function 잇단자리찾기(t As 목표, 방 As String, 칸들 As List(Of 칸), 방수용 As Dictionary(Of String, Integer),
                            울타리 As Dictionary(Of Integer, Integer()), op As 짜기옵션, 끝 As Integer, 까닭들 As Dictionary(Of String, Integer)) As List(Of 칸)
        For Each d In 날차례(t, 칸들)
            ' p stops at 끝-1 so that p+1 stays inside the range. Both hours fall on the same day.
            For p = Math.Max(1, op.시작교시) To 끝 - 1
                Dim j1 = 칸판정(t, 방, d, p, 칸들, 방수용, 울타리, op)
                If Not j1.가능 Then 까닭세기(까닭들, j1.까닭) : Continue For
                Dim k1 = 새칸(t, 방, d, p)
                Dim j2 = 칸판정(t, 방, d, p + 1, 칸들.Concat({k1}), 방수용, 울타리, op)
                If j2.가능 Then Return New List(Of 칸) From {k1, 새칸(t, 방, d, p + 1)}
                까닭세기(까닭들, j2.까닭)
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Strips the weekday, period and count so that the same cause at different times is counted
    ''' together. For example, "과학실이(가) 수3교시에 차 있습니다(2/2)." becomes "과학실이(가) 차 있습니다.".
    ''' </summary>
    Private Sub 까닭세기(까닭들 As Dictionary(Of String, Integer), 까닭 As String)
        ' 요일·교시를 뺀 까닭끼리 센다(예: "과학실이(가) 차 있습니다").
        Dim k = System.Text.RegularExpressions.Regex.Replace(If(까닭, ""), "[월화수목금]\d+교시에 ", "")
        k = System.Text.RegularExpressions.Regex.Replace(k, "\(\d+/\d+\)", "")
        까닭들(k) = If(까닭들.ContainsKey(k), 까닭들(k), 0) + 1
    End Sub

    Private Function 새칸(t As 목표, 방 As String, d As Integer, p As Integer) As 칸
        ' 특별실 is "" when the target has no room.
        Return New 칸 With {.교사id = t.줄.교사id, .요일 = d, .교시 = p, .과목 = t.줄.과목, .학년 = t.학년, .반 = t.반, .특별실 = 방}
    End Function

    Private Function 내칸인가(c As 칸, t As 목표) As Boolean
        ' Room is ignored, and subjects match after trimming.
        Return c.교사id = t.줄.교사id AndAlso c.학년 = t.학년 AndAlso c.반 = t.반 AndAlso If(c.과목, "").Trim() = If(t.줄.과목, "").Trim()
    End Function

    ''' <summary>
    ''' 대상 선생님이 비어 있고 그 학반도 비어 있는데, 특별실이 차서만 못 쓰는 시간 — "월3" 꼴.
    ''' </summary>
    Public Function 방때문에빈시간(대상id As String, 목표들 As List(Of 목표), 칸들 As List(Of 칸),
                            방수용 As Dictionary(Of String, Integer), 방표 As Dictionary(Of String, String)) As List(Of String)
        ' Scans periods 1 to 6 only, with no 울타리 or options. A time is listed once even if several
        ' of the teacher's targets hit it.
        Dim out As New List(Of String)
        If 목표들 Is Nothing Then Return out
        For d = 0 To 4
            For p = 1 To 6
                ' Times the teacher already teaches are not reported.
                If 칸들 IsNot Nothing AndAlso 칸들.Any(Function(c) c.교사id = 대상id AndAlso c.요일 = d AndAlso c.교시 = p) Then Continue For
                For Each t In 목표들
                    If t Is Nothing OrElse t.줄 Is Nothing OrElse t.줄.교사id <> 대상id Then Continue For
                    Dim 방 = ""
                    If 방표 IsNot Nothing AndAlso 방표.ContainsKey(t.줄.교사id & "|" & t.줄.과목) Then 방 = If(방표(t.줄.교사id & "|" & t.줄.과목), "").Trim()
                    If 방 = "" OrElse 방 = "." Then Continue For
                    ' The time counts when the same placement passes without a room but fails with
                    ' one, so the room is the only obstacle.
                    If 칸판정(t, "", d, p, 칸들, 방수용, Nothing, Nothing).가능 AndAlso Not 칸판정(t, 방, d, p, 칸들, 방수용, Nothing, Nothing).가능 Then
                        out.Add(요일글(d) & p)
                        Exit For
                    End If
                Next
            Next
        Next
        Return out
    End Function

    ''' <summary>칸들에서 겹친 것 — 같은 선생님·같은 학반이 한 시간에 둘, 특별실 수용을 넘은 것.</summary>
    Public Function 겹침검사(칸들 As List(Of 칸), 방수용 As Dictionary(Of String, Integer)) As List(Of String)
        Dim out As New List(Of String)
        If 칸들 Is Nothing Then Return out
        ' Groups by weekday and period, then reports teacher clashes, class clashes and room
        ' overflows within each group.
        For Each grp In 칸들.Where(Function(c) c IsNot Nothing).GroupBy(Function(c) c.요일 & "|" & c.교시)
            Dim 첫 = grp.First()
            Dim 때 = If(첫.요일 >= 0 AndAlso 첫.요일 < 5, 요일글(첫.요일).ToString(), CStr(첫.요일)) & 첫.교시 & "교시"
            For Each g In grp.GroupBy(Function(c) c.교사id).Where(Function(x) x.Count() > 1)
                out.Add(String.Format("{0} 선생님 {1} 겹침: {2}", g.Key, 때, String.Join(", ", g.Select(Function(c) c.과목 & c.학년 & "-" & c.반))))
            Next
            For Each g In grp.GroupBy(Function(c) c.학년 & "-" & c.반).Where(Function(x) x.Count() > 1)
                out.Add(String.Format("{0} {1} 겹침: {2}", g.Key, 때, String.Join(", ", g.Select(Function(c) c.과목 & "(" & c.교사id & ")"))))
            Next
            For Each g In grp.Where(Function(c) If(c.특별실, "").Trim() <> "" AndAlso c.특별실.Trim() <> ".").GroupBy(Function(c) c.특별실.Trim())
                Dim 수용 = 방수용몫(g.Key, 방수용)
                ' For example, two cells in a capacity-1 room give "과학실 수3교시 넘침: 2/1반".
                If g.Count() > 수용 Then out.Add(String.Format("{0} {1} 넘침: {2}/{3}반", g.Key, 때, g.Count(), 수용))
            Next
        Next
        Return out
    End Function

    ' 목록에 없는 방은 한 반, 1보다 작은 수용은 1로 본다.
    Private Function 방수용몫(방 As String, 방수용 As Dictionary(Of String, Integer)) As Integer
        ' Used by both 칸판정 and 겹침검사, so both apply the same capacity rule.
        If 방수용 IsNot Nothing AndAlso 방수용.ContainsKey(방) Then Return Math.Max(1, 방수용(방))
        Return 1
    End Function

    Private Function 앞숫자(s As String, 없으면 As Integer) As Integer
        ' Reads leading digits only. "3교시" gives 3, while "" or "x3" gives 없으면, as does a digit
        ' run too large for Integer.
        Dim t = New String(If(s, "").Trim().TakeWhile(AddressOf Char.IsDigit).ToArray())
        Dim v As Integer
        Return If(Integer.TryParse(t, v), v, 없으면)
    End Function

    Private Function 값(d As Dictionary(Of String, String), k As String) As String
        ' A Nothing dictionary, a missing key or a Nothing value all read as "".
        Return If(d Is Nothing OrElse Not d.ContainsKey(k), "", If(d(k), ""))
    End Function

End Module
End Namespace
