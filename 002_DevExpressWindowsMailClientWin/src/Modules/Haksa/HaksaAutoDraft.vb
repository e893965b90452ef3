' Builds a draft school-year calendar from nationwide statistics and returns it without saving
' anything. StatCache fetches the class-day combination, discretionary-day and holiday statistics
' once per year, memoizes per-item date rankings and tops up thin years from the previous year.
' BuildCore picks each ceremony date from those rankings and snaps it to a school day. It then
' enforces event order, adds discretionary closure days and reruns the calendar calculator,
' shifting dates until the computed semester counts match the targets or ten adjustments are
' spent. BuildPlans reruns Build over the variation table to collect distinct drafts, and fetch
' failures are swallowed and recorded in the cache's diagnostic list.
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Haksa
    '''<summary>
    '''학사일정 자동 초안 — 수업일수 조합 통계 + 공휴일 + 재량휴업일 후보 + 계산기 검산(최대 10회) 보정.
    '''통계를 받아 계산만 하고 저장하지 않는다.
    '''</summary>
    Public NotInheritable Class HaksaAutoDraft

        ''' <summary>
        ''' Caller choices for one draft; a zero in either 조합S1 or 조합S2 leaves the class-day
        ''' combination to statistics, and a 종업식 left at Nothing lets statistics choose the closing
        ''' date.
        ''' </summary>
        Public Class DraftOptions
            Public 연간일수 As Integer = 0           '0=연간 필터 없음
            Public 조합S1 As Integer = 0
            Public 조합S2 As Integer = 0
            Public 재량일수 As Integer = -1          '-1=통계로 자동
            ''' <summary>
            ''' Indexes the variation table of per-item candidate ranks; Build folds any integer,
            ''' negative ones included, into that table's range.
            ''' </summary>
            Public AltSeed As Integer = 0            '0=최빈
            Public 종업식 As Date = Nothing          '선생님이 고른 종업식 날짜(Nothing=통계)
        End Class

        ''' <summary>
        ''' Explains how one calendar item was chosen: 통계날짜 is the ranked statistical date, 확정날짜 the
        ''' date after school-day snapping and later corrections, 후보순위 the 1-based rank within the
        ''' year window (0 when the date did not come from a ranked row), and 지지율 that row's share
        ''' of schools in percent with one decimal.
        ''' </summary>
        Public Class ItemPick
            Public 항목 As String = ""
            Public 확정날짜 As Date = Nothing
            Public 통계날짜 As Date = Nothing
            Public 후보순위 As Integer = 0
            Public 학교수 As Integer = 0
            Public 지지율 As Double = 0
            Public 비고 As String = ""
        End Class

        ''' <summary>
        ''' Output of one draft: Haksa holds ten named calendar entries in a fixed order, Gong the
        ''' holidays plus chosen discretionary days sorted by date, S1 and S2 the last computed
        ''' counts against 목표S1 and 목표S2, and 보정로그 a readable trail of every correction.
        ''' </summary>
        Public Class DraftResult
            Public Haksa As New List(Of Tuple(Of String, Date))
            Public Gong As New List(Of Tuple(Of Date, String, String))
            Public S1 As Integer
            Public S2 As Integer
            Public 목표S1 As Integer
            Public 목표S2 As Integer
            Public 보정횟수 As Integer
            Public Picks As New List(Of ItemPick)
            Public 조합순위 As Integer = 0
            Public 조합지지율 As Double = 0
            Public 연간지지율 As Double = 0
            Public 재량일수목표 As Integer = 0
            Public 재량일수지지율 As Double = 0
            Public 재량일수자동 As Boolean = True
            Public 보정로그 As New List(Of String)
            Public AltSeed As Integer = 0
            ''' <summary>
            ''' One candidate rank per vacation item, in the order summer vacation, summer restart,
            ''' winter vacation, winter restart.
            ''' </summary>
            Public AltIdx As Integer() = New Integer(3) {}
            Public ReadOnly Property 검산일치 As Boolean
                Get
                    Return S1 = 목표S1 AndAlso S2 = 목표S2
                End Get
            End Property
            ''' <summary>
            ''' Identifies a draft by its calendar dates plus each holiday's month, day and name;
            ''' BuildPlans uses it to drop variants that came out identical, and holiday years are
            ''' not part of it.
            ''' </summary>
            Public ReadOnly Property Signature As String
                Get
                    Return String.Join("|", Haksa.Select(Function(h) h.Item2.ToString("yyyyMMdd"))) & "#" &
                           String.Join(",", Gong.Select(Function(g) g.Item1.ToString("MMdd") & g.Item2))
                End Get
            End Property
            ''' <summary>
            ''' Returns the first entry with that name, or the default Date when none matches; after
            ''' BuildCore clears the winter restart, 겨울개학식 also yields the default Date.
            ''' </summary>
            Public Function DateOf(항목명 As String) As Date
                For Each h In Haksa
                    If h.Item1 = 항목명 Then Return h.Item2
                Next
                Return Nothing
            End Function
        End Class

        ''' <summary>
        ''' Per-year statistics holder shared by every build for that year: Load fills the three
        ''' bulk sets eagerly, item rankings are fetched lazily and memoized, and 진단 gains one line
        ''' per fetch.
        ''' </summary>
        Public Class StatCache
            Public 연도 As String = ""
            ''' <summary>
            ''' Only Item3 (annual total with school count) and Item4 (first-semester days,
            ''' second-semester days, school count) are read in this file.
            ''' </summary>
            Public Su As Tuple(Of List(Of Tuple(Of Integer, Integer)), List(Of Tuple(Of Integer, Integer)),
                                  List(Of Tuple(Of Integer, Integer)), List(Of Tuple(Of Integer, Integer, Integer)))
            Public DayDist As List(Of Tuple(Of Integer, Integer))
            Public GongItems As List(Of Dictionary(Of String, String))
            Public 진단 As New List(Of String)
            ''' <summary>
            ''' Keyed by item name for the current year and by "작년|" plus the name for the previous
            ''' year; a failed fetch is stored as Nothing, so it is not retried on later calls.
            ''' </summary>
            Private ReadOnly itemStats As New Dictionary(Of String, List(Of Tuple(Of String, String, String, Integer)))
            ''' <summary>
            ''' Each of the three fetches sits in its own Try so one failure leaves only that field
            ''' Nothing; the diagnostic line is written right after each call so SvErr reports the
            ''' server error of that fetch.
            ''' </summary>
            Public Shared Function Load(연도 As String) As StatCache
                Dim c As New StatCache With {.연도 = 연도}
                Try : c.Su = LanleNixWebApi.Load수업일수분포(연도, "") : Catch : End Try
                c.진단.Add("수업일수분포: " & If(c.Su Is Nothing, "실패", "조합 " & c.Su.Item4.Count & "건") & SvErr())
                Try : c.DayDist = LanleNixWebApi.Load재량휴업일수분포(연도, "") : Catch : End Try
                c.진단.Add("재량일수분포: " & If(c.DayDist Is Nothing, "실패", c.DayDist.Count & "건") & SvErr())
                Try : c.GongItems = LanleNixWebApi.Load기본공휴일FromWeb(연도) : Catch : End Try
                c.진단.Add("기본공휴일: " & If(c.GongItems Is Nothing, "실패", c.GongItems.Count & "건") & SvErr())
                Return c
            End Function
            ''' <summary>
            ''' Formats the API client's last server error as a suffix, or returns an empty string
            ''' when there is none or reading it throws.
            ''' </summary>
            Private Shared Function SvErr() As String
                Dim m As String = ""
                Try : m = EduApiClient.LastServerError : Catch : End Try
                Return If(String.IsNullOrEmpty(m), "", " (서버: " & m & ")")
            End Function
            '해당 연도에 학교 수가 적으면 작년으로 보충(같은 월·같은 몇째 요일 날짜). 학교별 값은 안 건드림.
            Public Function ItemStat(item As String) As List(Of Tuple(Of String, String, String, Integer))
                ' The first request for an item both fetches and supplements it, and the result,
                ' even Nothing, is cached so the network is hit once per item.
                If Not itemStats.ContainsKey(item) Then
                    Dim r As List(Of Tuple(Of String, String, String, Integer)) = Nothing
                    Try : r = LanleNixWebApi.Load학사항목통계(item, AppSettings.gCity, 연도, True) : Catch : End Try
                    진단.Add("항목통계 " & item & ": " & If(r Is Nothing, "실패", r.Count & "건") & SvErr())
                    ' Supplementing runs even when the fetch failed, since 작년보충 accepts Nothing
                    ' rows; if it throws, r keeps the unsupplemented rows.
                    Try : r = 작년보충(item, r) : Catch : End Try
                    itemStats(item) = r
                End If
                Return itemStats(item)
            End Function

            '그 해 학교 수 합이 20 이상이면 그대로, 적으면 작년 날짜를 몇째 요일로 옮겨 보충.
            Private Function 작년보충(item As String, rows As List(Of Tuple(Of String, String, String, Integer))) As List(Of Tuple(Of String, String, String, Integer))
                ' Item4 is a row's school count; their sum decides whether this year's sample is
                ' large enough.
                Dim cur As Integer = 0
                If rows IsNot Nothing Then
                    For Each r In rows
                        cur += r.Item4
                    Next
                End If
                If cur >= 20 Then Return rows
                Dim 대상 As Integer
                ' A year string that is not a number above 2000 cannot name a previous year, so
                ' the rows are returned as they are.
                If Not Integer.TryParse(If(연도, "").Trim(), 대상) OrElse 대상 <= 2000 Then Return rows
                Dim lastRows = ItemStat작년(item)
                If lastRows Is Nothing OrElse lastRows.Count = 0 Then Return rows
                Dim merged = New List(Of Tuple(Of String, String, String, Integer))()
                If rows IsNot Nothing Then merged.AddRange(rows)
                ' Dedup is by the date string, so a last-year row mapping onto a date already
                ' present, or onto one added earlier in this loop, is dropped.
                Dim have = New HashSet(Of String)()
                For Each r In merged
                    have.Add(r.Item1)
                Next
                Dim dows() As String = {"일", "월", "화", "수", "목", "금", "토"}
                For Each r In lastRows
                    Dim d = ParseD(r.Item1)
                    If Not d.HasValue Then Continue For
                    ' Maps the old date onto the same weekday-of-month in the target school year,
                    ' so a Tuesday stays a Tuesday; rows with no such day are skipped.
                    Dim 대체 = 몇째요일로(d.Value, 대상)
                    If Not 대체.HasValue Then Continue For
                    Dim s = 대체.Value.ToString("yyyy.MM.dd")
                    If have.Contains(s) Then Continue For
                    have.Add(s)
                    ' The weekday name is recomputed for the mapped date while the third field and
                    ' the school count carry over from last year.
                    merged.Add(Tuple.Create(s, dows(CInt(대체.Value.DayOfWeek)), r.Item3, r.Item4))
                Next
                ' Sorted by school count descending so callers walking the list in order meet the
                ' most common dates first, with both years mixed.
                merged.Sort(Function(a, b) b.Item4.CompareTo(a.Item4))
                진단.Add("항목통계 " & item & ": 작년 보충 → " & merged.Count & "건(그 해 " & cur & "학교뿐)")
                Return merged
            End Function
            '작년 d와 같은 달의 몇째 요일인 날짜(대상년도). 말일 근처는 뒤에서부터 매칭.
            Private Shared Function 몇째요일로(d As Date, 학년도 As Integer) As Date?
                ' March to December map into the school year itself, January and February into the
                ' following calendar year.
                Dim 대상년 As Integer = If(d.Month >= 3, 학년도, 학년도 + 1)
                Dim 말일 As Integer = Date.DaysInMonth(d.Year, d.Month)
                ' For the last two days of a month the distance from month end is kept; for
                ' example the 30th of a 31-day month is one day before the end, so a 30-day target
                ' month gives the 29th, used only if it is a weekday, otherwise the
                ' weekday-of-month rule below applies.
                If d.Day >= 말일 - 1 Then
                    Dim 대체일 As Integer = Date.DaysInMonth(대상년, d.Month)
                    Dim 원일 As Integer = Math.Max(1, 대체일 - (말일 - d.Day))
                    Dim c = New Date(대상년, d.Month, 원일)
                    If c.DayOfWeek <> DayOfWeek.Saturday AndAlso c.DayOfWeek <> DayOfWeek.Sunday Then Return c
                End If
                ' Which occurrence of its weekday d is: days 1 to 7 give 1, days 8 to 14 give 2,
                ' and so on.
                Dim 순 As Integer = (d.Day - 1) \ 7 + 1
                Dim 월앞 As New Date(대상년, d.Month, 1)
                ' Days from the 1st to the first matching weekday; for example the 17th is the
                ' third occurrence, and if d is a Wednesday and the target month starts on a
                ' Friday the gap is (3 - 5 + 7) Mod 7 = 5, so the first Wednesday is the 6th and
                ' the result the 20th.
                Dim 앞빈 As Integer = ((CInt(d.DayOfWeek) - CInt(월앞.DayOfWeek)) + 7) Mod 7
                Dim 일 As Integer = 1 + 앞빈 + (순 - 1) * 7
                ' A fifth occurrence may not exist in the target month, and then no date is
                ' produced.
                If 일 > Date.DaysInMonth(대상년, d.Month) Then Return Nothing
                Return New Date(대상년, d.Month, 일)
            End Function
            '전년도 학사항목통계(연도-1) — 보충 원천.
            Public Function ItemStat작년(item As String) As List(Of Tuple(Of String, String, String, Integer))
                ' The prefix keeps previous-year rows apart from current-year entries in the same
                ' dictionary.
                Dim key As String = "작년|" & item
                If Not itemStats.ContainsKey(key) Then
                    Dim r As List(Of Tuple(Of String, String, String, Integer)) = Nothing
                    Dim y As Integer
                    ' Unparsable years or years not above 2000 leave r as Nothing, which is cached
                    ' like a failed fetch.
                    If Integer.TryParse(If(연도, "").Trim(), y) AndAlso y > 2000 Then
                        Try : r = LanleNixWebApi.Load학사항목통계(item, AppSettings.gCity, (y - 1).ToString(), True) : Catch : End Try
                    End If
                    itemStats(key) = r
                    진단.Add("항목통계(작년) " & item & ": " & If(r Is Nothing, "실패", r.Count & "건") & SvErr())
                End If
                Return itemStats(key)
            End Function
        End Class

        ''' <summary>
        ''' Private constructor; the class is used only through its shared members.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>방학식·개학식 후보순위 변주(여름방학식, 여름개학식, 겨울방학식, 겨울개학식).</summary>
        Private Shared ReadOnly 변주표 As Integer()() = New Integer()() {
            New Integer() {0, 0, 0, 0},
            New Integer() {1, 0, 0, 0},
            New Integer() {0, 0, 1, 0},
            New Integer() {1, 1, 0, 0},
            New Integer() {0, 0, 1, 1},
            New Integer() {1, 1, 1, 1},
            New Integer() {2, 0, 0, 0},
            New Integer() {0, 0, 2, 0},
            New Integer() {2, 2, 0, 0},
            New Integer() {1, 0, 1, 0}
        }

        '''<summary>seed번째 수업일수 조합과 그에 따른 후보순위로 초안을 만든다.</summary>
        Public Shared Function Build(연도 As String, seed As Integer) As DraftResult
            ' Loads a fresh cache on each call, unlike the options overload, which can reuse one.
            Dim cache = StatCache.Load(연도)
            Dim su = If(cache.Su Is Nothing, Nothing, cache.Su.Item4)
            ' Built-in targets used when no combination statistics arrived.
            Dim tS1 As Integer = 98, tS2 As Integer = 92
            If su IsNot Nothing AndAlso su.Count > 0 Then
                ' The seed walks the combination list cyclically: seed Mod count picks the
                ' combination.
                Dim t = su(seed Mod su.Count) : tS1 = t.Item1 : tS2 = t.Item2
            End If
            ' The quotient becomes the candidate rank for all four vacation items, so each full
            ' pass over the combinations moves to the next-ranked vacation dates; with 5
            ' combinations, seed 7 takes combination index 2 and rank 1 (the second most common
            ' date), and with no statistics the count is treated as 1 so the rank equals the seed.
            Dim q = seed \ Math.Max(1, If(su Is Nothing OrElse su.Count = 0, 1, su.Count))
            Dim r = BuildCore(연도, tS1, tS2, Auto재량목표(cache), New Integer() {q, q, q, q}, cache, Nothing)
            r.AltSeed = seed : r.AltIdx = New Integer() {q, q, q, q}
            기록조합통계(r, cache, tS1, tS2)
            Return r
        End Function

        '''<summary>옵션(연간 필터·조합 선택·재량일수·안n) 적용 초안.</summary>
        Public Shared Function Build(연도 As String, opt As DraftOptions, Optional cache As StatCache = Nothing) As DraftResult
            ' A cache passed in is reused, which lets BuildPlans fetch statistics once for all
            ' variants.
            If cache Is Nothing Then cache = StatCache.Load(연도)
            Dim su = If(cache.Su Is Nothing, Nothing, cache.Su.Item4)
            Dim tS1 As Integer = 98, tS2 As Integer = 92
            Dim 연간필터해제 As Boolean = False
            ' An explicit combination wins only when both semester counts are positive.
            If opt.조합S1 > 0 AndAlso opt.조합S2 > 0 Then
                tS1 = opt.조합S1 : tS2 = opt.조합S2
            ElseIf su IsNot Nothing AndAlso su.Count > 0 Then
                Dim base = su
                If opt.연간일수 > 0 Then
                    ' Keeps combinations whose two semester counts add up to the chosen yearly
                    ' total; the first remaining entry is taken, so list order decides the pick.
                    Dim filt = su.Where(Function(cb) cb.Item1 + cb.Item2 = opt.연간일수).ToList()
                    ' When nothing matches, the unfiltered first entry is used and a note is added
                    ' to the log after the build.
                    If filt.Count > 0 Then base = filt Else 연간필터해제 = True
                End If
                tS1 = base(0).Item1 : tS2 = base(0).Item2
            End If
            ' Any non-negative request, 0 included, is honored; only negative values fall back to
            ' the statistical target.
            Dim 목표 As Integer = If(opt.재량일수 >= 0, opt.재량일수, Auto재량목표(cache))
            ' The double modulo keeps negative seeds in range, for example -3 gives ((-3 Mod 10) +
            ' 10) Mod 10 = 7.
            Dim altIdx = 변주표(((opt.AltSeed Mod 변주표.Length) + 변주표.Length) Mod 변주표.Length)
            Dim r = BuildCore(연도, tS1, tS2, 목표, altIdx, cache, opt.종업식)
            r.AltSeed = opt.AltSeed
            r.AltIdx = altIdx
            r.재량일수자동 = (opt.재량일수 < 0)
            기록조합통계(r, cache, tS1, tS2)
            If 연간필터해제 Then
                ' Inserted at position 0 so this substitution is the first log line, ahead of
                ' everything BuildCore wrote.
                r.보정로그.Insert(0, "선택한 연간 " & opt.연간일수 & "일의 조합 통계가 없어 전국 최다 조합(" & tS1 & "+" & tS2 & ")으로 대체")
            End If
            Return r
        End Function

        '변주표를 차례로 적용해 서로 다른(Signature) 초안을 want개까지 모은다.
        Public Shared Function BuildPlans(연도 As String, opt As DraftOptions, want As Integer, Optional cache As StatCache = Nothing) As List(Of DraftResult)
            ' Loaded once here and shared by all variants.
            If cache Is Nothing Then cache = StatCache.Load(연도)
            Dim out = New List(Of DraftResult)()
            Dim sigs = New HashSet(Of String)()
            ' Walks the variation table in order, so the plan using top-ranked dates everywhere
            ' comes first; fewer than want plans come back when variants repeat a Signature or
            ' throw, and none when want is zero or less.
            For k = 0 To 변주표.Length - 1
                If out.Count >= want Then Exit For
                ' Every option is copied except AltSeed, which becomes the table index k.
                Dim variantOpt As New DraftOptions With {.연간일수 = opt.연간일수, .조합S1 = opt.조합S1, .조합S2 = opt.조합S2, .재량일수 = opt.재량일수, .AltSeed = k, .종업식 = opt.종업식}
                Try
                    Dim d = Build(연도, variantOpt, cache)
                    ' HashSet.Add returns False for an already-seen signature, so duplicates are
                    ' dropped.
                    If sigs.Add(d.Signature) Then out.Add(d)
                Catch
                End Try
            Next
            Return out
        End Function

        '재량일수 목표: day_dist 최다 분포의 일수(1~5일 때만). 없으면 2.
        Private Shared Function Auto재량목표(cache As StatCache) As Integer
            ' Default target when the distribution is missing, empty, or its mode falls outside 1
            ' to 5.
            Dim t As Integer = 2
            If cache.DayDist IsNot Nothing AndAlso cache.DayDist.Count > 0 Then
                ' Mode by school count; among equal counts the earliest entry wins, since the
                ' ordering keeps ties in their original order.
                Dim mode = cache.DayDist.OrderByDescending(Function(x) x.Item2).First()
                If mode.Item1 >= 1 AndAlso mode.Item1 <= 5 Then t = mode.Item1
            End If
            Return t
        End Function

        ''' <summary>
        ''' Fills the rank and share fields for the chosen combination; any exception leaves those
        ''' fields at their defaults.
        ''' </summary>
        Private Shared Sub 기록조합통계(r As DraftResult, cache As StatCache, tS1 As Integer, tS2 As Integer)
            Try
                If cache.Su Is Nothing Then Exit Sub
                Dim s = cache.Su.Item4
                Dim total = s.Sum(Function(cb) cb.Item3)
                For i = 0 To s.Count - 1
                    If s(i).Item1 = tS1 AndAlso s(i).Item2 = tS2 Then
                        ' The rank is the 1-based position in the list as received; a combination
                        ' absent from the list, such as one typed by the caller, keeps rank 0 and
                        ' share 0.
                        r.조합순위 = i + 1
                        ' Share in percent with one decimal, for example 30 of 120 schools gives
                        ' 25.0.
                        If total > 0 Then r.조합지지율 = Math.Round(s(i).Item3 / total * 100.0, 1)
                        Exit For
                    End If
                Next
                Dim yearDist = cache.Su.Item3
                Dim dayTotal = yearDist.Sum(Function(y) y.Item2)
                For Each entry In yearDist
                    ' The annual share looks up the total of both semesters, for example 98 + 92 =
                    ' 190 days.
                    If entry.Item1 = tS1 + tS2 Then
                        If dayTotal > 0 Then r.연간지지율 = Math.Round(entry.Item2 / dayTotal * 100.0, 1)
                        Exit For
                    End If
                Next
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Produces one draft for fixed targets: statistical picks, conventional fallbacks,
        ''' ordering, discretionary days, then the calculator loop; 종업지정 pins the closing date
        ''' unless it is Nothing.
        ''' </summary>
        Private Shared Function BuildCore(연도 As String, tS1 As Integer, tS2 As Integer, 재량목표 As Integer, altIdx As Integer(), cache As StatCache, Optional 종업지정 As Date = Nothing) As DraftResult
            ' Val tolerates trailing non-digits; anything under 2000 falls back to the current
            ' calendar year.
            Dim 연도숫자 As Integer = CInt(Val(연도))
            If 연도숫자 < 2000 Then 연도숫자 = Date.Now.Year
            Dim r As New DraftResult With {.목표S1 = tS1, .목표S2 = tS2, .재량일수목표 = 재량목표}
            '재량일수 목표의 지지율(day_dist).
            If cache.DayDist IsNot Nothing AndAlso cache.DayDist.Count > 0 Then
                ' Share of schools using exactly the target number of discretionary days; it stays
                ' 0 when the target does not occur in the distribution.
                Dim dtotal = cache.DayDist.Sum(Function(x) x.Item2)
                For Each entry In cache.DayDist
                    If entry.Item1 = 재량목표 Then
                        If dtotal > 0 Then r.재량일수지지율 = Math.Round(entry.Item2 / dtotal * 100.0, 1)
                        Exit For
                    End If
                Next
            End If

            '1) 공휴 목록(같은 날짜 중복 제거). 서버 목록이 없으면 내장 최소 세트.
            Dim gongList = New List(Of Tuple(Of Date, String, String))()
            ' gongSet is the non-school-day set used by every snapping, shifting and counting step
            ' below; discretionary days join it later.
            Dim gongSet As New HashSet(Of Date)()
            If cache.GongItems IsNot Nothing Then
                For Each it In cache.GongItems
                    Dim gd = ParseD(GetV(it, "날짜"))
                    ' Rows with an unparsable date are skipped, and a second row for the same date
                    ' is dropped.
                    If gd.HasValue AndAlso gongSet.Add(gd.Value) Then gongList.Add(Tuple.Create(gd.Value, GetV(it, "휴일명"), GetV(it, "비고")))
                Next
            End If
            ' The built-in set is used both when the server list is missing and when none of its
            ' dates parsed.
            If gongList.Count = 0 Then
                For Each gt In 내장공휴일(연도숫자)
                    If gongSet.Add(gt.Item1) Then gongList.Add(gt)
                Next
                r.보정로그.Add("서버 기본공휴일을 못 받아 내장 최소 공휴일 " & gongList.Count & "건 사용")
            End If

            '2) 항목 선정: 해당년도 ±1년 후보 안에서 후보순위(altN)번째 날짜를 수업일로 보정.
            Dim pick = Function(item As String, altN As Integer, forward As Boolean) As ItemPick
                           ' Counts schools only over rows dated within one year either side of
                           ' the school year, so shares are relative to that window.
                           Dim ip As New ItemPick With {.항목 = item}
                           Dim rows = cache.ItemStat(item)
                           If rows IsNot Nothing Then
                               Dim cur As Integer = 0
                               For Each rr In rows
                                   Dim rd = ParseD(rr.Item1)
                                   If rd.HasValue AndAlso rd.Value.Year >= 연도숫자 - 1 AndAlso rd.Value.Year <= 연도숫자 + 1 Then cur += rr.Item4
                               Next
                               ' altN is a 0-based rank among in-window rows in list order, and
                               ' out-of-window rows do not use up a rank; when altN reaches past
                               ' the last in-window row no date is set and the conventional
                               ' fallback below applies.
                               Dim rank As Integer = 0
                               For Each rr In rows
                                   Dim rd = ParseD(rr.Item1)
                                   If Not (rd.HasValue AndAlso rd.Value.Year >= 연도숫자 - 1 AndAlso rd.Value.Year <= 연도숫자 + 1) Then Continue For
                                   If rank = altN Then
                                       ip.통계날짜 = rd.Value
                                       ip.후보순위 = rank + 1
                                       ip.학교수 = rr.Item4
                                       If cur > 0 Then ip.지지율 = Math.Round(rr.Item4 / cur * 100.0, 1)
                                       ' Start-type items snap forward to the next school day and
                                       ' end-type items back to the previous one, as set by each
                                       ' call's forward flag.
                                       ip.확정날짜 = 수업일보정(rd.Value, gongSet, forward)
                                       If ip.확정날짜 <> ip.통계날짜 Then ip.비고 = "주말·공휴 보정 " & ip.통계날짜.ToString("M/d") & "→" & ip.확정날짜.ToString("M/d")
                                       Exit For
                                   End If
                                   rank += 1
                               Next
                           End If
                           Return ip
                       End Function
            ' Opening, entrance, closing and graduation take the top-ranked date; only the four
            ' vacation items vary by altIdx.
            Dim pSi As ItemPick = pick("시업식", 0, True)
            Dim pIp As ItemPick = pick("입학식", 0, True)
            Dim pY As ItemPick = pick("여름방학식", altIdx(0), False)
            Dim pS As ItemPick = pick("여름개학식", altIdx(1), True)
            Dim pW As ItemPick = pick("겨울방학식", altIdx(2), False)
            Dim pK As ItemPick = pick("겨울개학식", altIdx(3), True)
            Dim pC As ItemPick = pick("종업식", 0, False)
            Dim pG As ItemPick = pick("졸업식", 0, False)
            ' A default Date here means the pick found no in-window statistical date.
            Dim 시업 As Date = pSi.확정날짜, 입학 As Date = pIp.확정날짜
            Dim 여름방, 여름개, 겨울방, 겨울개, 종업, 졸업 As Date
            여름방 = pY.확정날짜 : 여름개 = pS.확정날짜 : 겨울방 = pW.확정날짜
            겨울개 = pK.확정날짜 : 종업 = pC.확정날짜 : 졸업 = pG.확정날짜
            '해당년도 통계가 없는 항목은 관행 날짜로(입학식·겨울개학식·졸업식은 앞 항목과 같은 날).
            If 시업 = Nothing Then 시업 = 수업일보정(New Date(연도숫자, 3, 2), gongSet, True) : pSi.비고 = "통계 없음 — 관행 3/2"
            ' Entrance copies the already-resolved opening date, so this step must follow the
            ' opening fallback.
            If 입학 = Nothing Then 입학 = 시업 : pIp.비고 = "통계 없음 — 시업식과 같은 날"
            If 여름방 = Nothing Then 여름방 = 수업일보정(New Date(연도숫자, 7, 24), gongSet, False) : pY.비고 = "통계 없음 — 관행 7/24"
            If 여름개 = Nothing Then 여름개 = 수업일보정(New Date(연도숫자, 8, 18), gongSet, True) : pS.비고 = "통계 없음 — 관행 8/18"
            ' The winter fallback snaps backward from the last day of the calendar year to the
            ' nearest school day.
            If 겨울방 = Nothing Then 겨울방 = 수업일보정(New Date(연도숫자, 12, 31), gongSet, False) : pW.비고 = "통계 없음 — 관행 12/31"
            ' Equal winter vacation and restart dates mark a year with no winter break between
            ' them, a case the ordering rules and final cleanup treat specially.
            If 겨울개 = Nothing Then 겨울개 = 겨울방 : pK.비고 = "통계 없음 — 겨울방학식과 같은 날"
            ' The closing fallback lies in January of the next calendar year, since the school
            ' year runs on from March.
            If 종업 = Nothing Then 종업 = 수업일보정(New Date(연도숫자 + 1, 1, 12), gongSet, False) : pC.비고 = "통계 없음 — 관행 1/12"
            If 졸업 = Nothing Then 졸업 = 종업 : pG.비고 = "통계 없음 — 종업식과 같은 날"
            '선생님이 종업식 날짜를 고른 경우: 종업식을 수업일로 고정(졸업식이 같은 날이었으면 함께).
            Dim 종업고정 = (종업지정 <> Nothing)
            If 종업고정 Then
                ' Captured before the closing moves so graduation follows only if it shared the
                ' statistical closing date.
                Dim 졸동 As Boolean = (졸업 = 종업)
                종업 = 수업일보정(종업지정, gongSet, False)
                pC.확정날짜 = 종업 : pC.비고 = "선생님이 고른 날짜" & If(종업 <> 종업지정,
                                                                      " (주말·공휴 보정 " & 종업지정.ToString("M/d") & "→" & 종업.ToString("M/d") & ")", "")
                If 졸동 Then 졸업 = 종업
            End If

            '3) 순서·겹침 정리(검산 반복마다 다시 적용).
            Dim 순서정리 As New Action(Sub()
                                       '여름 순서 역전/겹침(개학식이 방학식보다 빠르거나 같으면) 3주 뒤로.
                                       If 여름개 <= 여름방 Then 여름개 = 수업일보정(여름방.AddDays(21), gongSet, True) : r.보정로그.Add("여름개학식이 방학식보다 빨라 " & 여름개.ToString("M/d") & "로 순서 보정")
                                       '겨울방학식이 여름개학식보다 빠르거나 같으면 12/31로(관행).
                                       If 겨울방 <= 여름개 Then 겨울방 = 수업일보정(New Date(연도숫자, 12, 31), gongSet, False) : r.보정로그.Add("겨울방학식 순서 보정 → " & 겨울방.ToString("M/d"))
                                       ' The lambda changes the enclosing locals directly, so each
                                       ' later invocation sees the current dates; a winter restart
                                       ' earlier than its vacation is set to the same day rather
                                       ' than shifted three weeks as in the summer case.
                                       If 겨울개 < 겨울방 Then 겨울개 = 겨울방 : r.보정로그.Add("겨울개학식이 방학식보다 빨라 같은 날로 보정")
                                       '종업식이 겨울개학식보다 빠르거나 같으면(셋이 모두 같은 날인 경우 제외).
                                       If 종업 <= 겨울개 AndAlso (겨울방 <> 겨울개 OrElse 겨울개 <> 종업) Then
                                           ' With the closing pinned the winter restart moves
                                           ' instead; for example, from a Friday closing with no
                                           ' holidays, four school days back is the Monday of that
                                           ' week, used only if it is still after the winter
                                           ' vacation.
                                           If 종업고정 Then
                                               ' 종업식은 움직이지 않고 겨울개학식을 수업일 4일 앞으로 당긴다.
                                               Dim 당김 = 수업일이동(종업, -4, gongSet)
                                               If 당김 > 겨울방 Then
                                                   겨울개 = 당김 : r.보정로그.Add("겨울개학식을 종업식 앞으로 당김 → " & 겨울개.ToString("M/d"))
                                               Else
                                                   '당길 수 없으면 겨울방학식·겨울개학식을 종업식과 같은 날로.
                                                   If 겨울방 <> 종업 OrElse 겨울개 <> 종업 Then
                                                       겨울방 = 종업 : 겨울개 = 종업
                                                       ' Collapsing all three to one day also keeps the
                                                       ' condition above false on later invocations,
                                                       ' because the all-equal case is excluded.
                                                       r.보정로그.Add("겨울방학 뒤에 수업이 없어 겨울방학식·겨울개학식을 종업식과 같은 날로 보정")
                                                   End If
                                               End If
                                           Else
                                               종업 = 수업일이동(겨울개, 4, gongSet)
                                               졸업 = 종업
                                               ' An unpinned closing moves to four school days
                                               ' after the winter restart, and graduation moves
                                               ' with it.
                                               r.보정로그.Add("종업식을 겨울개학식 뒤로 옮김 → " & 종업.ToString("M/d"))
                                           End If
                                       End If
                                       '종업식이 겨울방학식보다 빠르면 같은 날로(졸업식도 함께).
                                       If 종업 < 겨울방 Then 종업 = 겨울방 : 졸업 = 종업 : r.보정로그.Add("종업식이 겨울방학식보다 빨라 같은 날로 보정(졸업식도 함께)")
                                   End Sub)
            순서정리.Invoke()

            '재량휴업일: 수업기간(시업식~종업식) 안, 방학이 아닌 날. 징검다리 후보 먼저, 모자라면 통계 순.
            Dim 재량목록 As New List(Of ItemPick)()
            ' A target of 0 adds no discretionary days and logs nothing.
            If 재량목표 > 0 Then
                ' Three times the target is requested so enough candidates survive the filters
                ' below.
                For Each dk In 징검다리후보목록(cache, 연도숫자, 재량목표 * 3)
                    If 재량목록.Count >= 재량목표 Then Exit For
                    Dim dm As Date = dk.Item1
                    If gongSet.Contains(dm) Then Continue For
                    ' Vacation bounds are exclusive: a day equal to a vacation ceremony or restart
                    ' date is allowed.
                    If dm > 여름방 AndAlso dm < 여름개 Then Continue For
                    If dm > 겨울방 AndAlso dm < 겨울개 Then Continue For
                    ' Only days from opening through closing inclusive are kept.
                    If dm < 시업 OrElse dm > 종업 Then Continue For
                    재량목록.Add(New ItemPick With {.항목 = "재량휴업일", .확정날짜 = dm, .통계날짜 = dm, .후보순위 = 0, .학교수 = 0, .지지율 = 0, .비고 = "징검다리 " & dk.Item2 & "일 연휴"})
                Next
                ' Statistical dates fill any remaining slots in list order.
                Dim ids = cache.ItemStat("재량휴업일")
                If ids IsNot Nothing Then
                    Dim idsTotal As Integer = 0
                    For Each ir In ids
                        idsTotal += ir.Item4
                    Next
                    ' 순위 counts every parsable row, including ones the filters skip, so it is the
                    ' row's rank in the full list.
                    Dim 순위 As Integer = 0
                    For Each ir In ids
                        If 재량목록.Count >= 재량목표 Then Exit For
                        Dim ird = ParseD(ir.Item1)
                        If Not ird.HasValue Then Continue For
                        순위 += 1
                        Dim xd As Date = ird.Value
                        ' Unlike bridge candidates, which are always weekdays, these rows can fall
                        ' on weekends, so weekends are filtered here.
                        If xd.DayOfWeek = DayOfWeek.Saturday OrElse xd.DayOfWeek = DayOfWeek.Sunday Then Continue For
                        If gongSet.Contains(xd) Then Continue For
                        If xd > 여름방 AndAlso xd < 여름개 Then Continue For
                        If xd > 겨울방 AndAlso xd < 겨울개 Then Continue For
                        If xd < 시업 OrElse xd > 종업 Then Continue For
                        ' Avoids repeating a date already taken as a bridge candidate.
                        Dim 중복 As Boolean = False
                        For Each qp In 재량목록
                            If qp.확정날짜 = xd Then
                                중복 = True
                                Exit For
                            End If
                        Next
                        If 중복 Then Continue For
                        재량목록.Add(New ItemPick With {.항목 = "재량휴업일", .확정날짜 = xd, .통계날짜 = xd, .후보순위 = 순위, .학교수 = ir.Item4,
                                                        .지지율 = If(idsTotal > 0, Math.Round(ir.Item4 / idsTotal * 100.0, 1), 0.0)})
                    Next
                End If
                If 재량목록.Count < 재량목표 Then r.보정로그.Add("재량휴업일 후보 부족 — 목표 " & 재량목표 & "일 중 " & 재량목록.Count & "일만 채움")
            End If
            ' Adding the chosen days to gongSet makes the calculator and later shifts treat them
            ' as non-school days.
            For Each rp In 재량목록
                gongSet.Add(rp.확정날짜)
                gongList.Add(Tuple.Create(rp.확정날짜, "재량휴업일", "전국참고"))
            Next

            '4) 계산기: 순서 정리 → S1·S2 계산 → 검산 → 이동(최대 10회).
            Dim 공 As Integer = 0
            ' Runs at most eleven calculations with up to ten adjustment rounds; 공 counts the
            ' adjustments made before the latest calculation and is stored as 보정횟수.
            Do
                순서정리.Invoke()
                ' Each round first reapplies the ordering rules, since the previous round's shifts
                ' may have broken them.
                Dim 결과 = 계산(시업, 입학, 여름방, 여름개, 겨울방, 겨울개, 졸업, 종업, gongSet)
                r.S1 = 결과.일학기 : r.S2 = 결과.이학기 : r.보정횟수 = 공
                ' A positive diff means that semester has too few days; for example target 98 and
                ' computed 96 give diff1 = 2, moving the summer vacation two school days later.
                Dim diff1 = tS1 - 결과.일학기, diff2 = tS2 - 결과.이학기
                If diff1 = 0 AndAlso diff2 = 0 Then Exit Do
                If 공 = 10 Then Exit Do
                If diff1 <> 0 Then
                    Dim old As Date = 여름방
                    여름방 = 수업일이동(여름방, diff1, gongSet)
                    r.보정로그.Add("검산 " & (공 + 1) & "회: 1학기 " & 결과.일학기 & "→" & tS1 & "일 — 여름방학식 " & old.ToString("M/d") & "→" & 여름방.ToString("M/d"))
                End If
                If diff2 <> 0 Then
                    If 종업고정 Then
                        ' 종업식은 손대지 않고 여름개학식을 움직인다(여름방학식 뒤 14~45일 안에서).
                        Dim old As Date = 여름개
                        ' Moving the summer restart earlier by diff2 school days lengthens the
                        ' second semester while the pinned closing stays put.
                        Dim 새 = 수업일이동(여름개, -diff2, gongSet)
                        ' The new restart must lie more than 13 and at most 45 days after the
                        ' summer vacation; otherwise the closing shifts despite the pin.
                        If 새 <= 여름방.AddDays(13) OrElse 새 > 여름방.AddDays(45) Then
                            ' 그 범위를 못 지키면 부득이 종업식 쪽을 움직인다
                            Dim old종업 As Date = 종업
                            종업 = 수업일이동(종업, diff2, gongSet)
                            졸업 = 종업
                            r.보정로그.Add("검산 " & (공 + 1) & "회: 여름방학 길이(2~45일)를 지키느라 부득이 종업식 " & old종업.ToString("M/d") & "→" & 종업.ToString("M/d") & "로 보정")
                        Else
                            여름개 = 새
                            r.보정로그.Add("검산 " & (공 + 1) & "회: 2학기 " & 결과.이학기 & "→" & tS2 & "일 — 종업식 고정, 여름개학식 " & old.ToString("M/d") & "→" & 여름개.ToString("M/d"))
                        End If
                    Else
                        Dim old As Date = 종업
                        ' When winter vacation, restart and closing share one day they move
                        ' together, keeping the no-winter-break shape.
                        Dim 겨울방과같이이동 = (겨울방 = 종업 AndAlso 겨울개 = 종업)
                        종업 = 수업일이동(종업, diff2, gongSet)
                        졸업 = 종업
                        If 겨울방과같이이동 Then 겨울방 = 종업 : 겨울개 = 종업
                        r.보정로그.Add("검산 " & (공 + 1) & "회: 2학기 " & 결과.이학기 & "→" & tS2 & "일 — 종업식 " & old.ToString("M/d") & "→" & 종업.ToString("M/d") & If(겨울방과같이이동, "(겨울방학식도 함께)", ""))
                    End If
                End If
                공 += 1
            Loop While 공 <= 10
            순서정리.Invoke()
            ' A collapsed winter break is stored as winter vacation on the closing date with no
            ' winter restart; S1 and S2 keep the values from the last loop calculation.
            If 겨울개 = 겨울방 Then 겨울방 = 종업 : 겨울개 = Nothing

            ' The first semester ends the day before the summer restart, which is also the
            ' second-semester start; this day is not snapped to a school day.
            Dim 마지막수업 = 여름개.AddDays(-1)

            '5) 결과 조립 — 공휴(재량휴업일 포함)는 Gong.
            r.Haksa.Add(Tuple.Create("시업식", 시업))
            ' Haksa keeps a fixed entry order, which Signature relies on when it joins the dates.
            r.Haksa.Add(Tuple.Create("입학식", 입학))
            r.Haksa.Add(Tuple.Create("여름방학식", 여름방))
            r.Haksa.Add(Tuple.Create("여름개학식", 여름개))
            r.Haksa.Add(Tuple.Create("1학기종료일", 마지막수업))
            r.Haksa.Add(Tuple.Create("2학기시작일", 여름개))
            r.Haksa.Add(Tuple.Create("겨울방학식", 겨울방))
            r.Haksa.Add(Tuple.Create("겨울개학식", 겨울개))
            r.Haksa.Add(Tuple.Create("졸업식", 졸업))
            r.Haksa.Add(Tuple.Create("종업식", 종업))
            ' Holidays and discretionary days are merged and sorted by date, since discretionary
            ' days were appended after the holidays.
            r.Gong = gongList.OrderBy(Function(g) g.Item1).ToList()
            ' Records the final date on each pick, and for ranked picks whose snapped date later
            ' moved, appends that change to the note.
            Dim addP = Sub(p As ItemPick, final As Date)
                           If p.후보순위 > 0 AndAlso p.확정날짜 <> Nothing AndAlso p.확정날짜 <> final Then p.비고 = p.비고 & If(p.비고 = "", "", " · ") & "검산·순서 보정 " & p.확정날짜.ToString("M/d") & "→" & final.ToString("M/d")
                           p.확정날짜 = final : r.Picks.Add(p)
                       End Sub
            addP(pSi, 시업) : addP(pIp, 입학)
            addP(pY, 여름방) : addP(pS, 여름개)
            ' These two derived entries come from no statistics, so their rank stays 0.
            Dim pSyupE As New ItemPick With {.항목 = "1학기종료일", .확정날짜 = 마지막수업, .비고 = "여름개학식 전날(자동)"}
            Dim pSyupS As New ItemPick With {.항목 = "2학기시작일", .확정날짜 = 여름개, .비고 = "여름개학식과 같은 날(자동)"}
            r.Picks.Add(pSyupE) : r.Picks.Add(pSyupS)
            addP(pW, 겨울방) : addP(pK, 겨울개)
            addP(pG, 졸업) : addP(pC, 종업)
            '재량휴업일
            For Each rp In 재량목록
                ' Discretionary picks go last, in the order they were chosen.
                r.Picks.Add(rp)
            Next
            Return r
        End Function

        ''' <summary>
        ''' Maps the dates onto the calculator input, with the summer restart also as
        ''' second-semester start, and passes gongSet as non-school days plus an empty second set;
        ''' only the two semester totals of the result are read.
        ''' </summary>
        Private Shared Function 계산(시업 As Date, 입학 As Date, 여름방학 As Date, 여름개학 As Date, 겨울방학 As Date, 겨울개학 As Date, 졸업 As Date, 종업 As Date, gongSet As HashSet(Of Date)) As 수업일수결과
            Dim c As New 학사일정입력() With {
                .시업식 = 시업, .입학식 = 입학, .여름방학식 = 여름방학, .여름개학식 = 여름개학,
                .이학기시작일 = 여름개학, .겨울방학식 = 겨울방학, .겨울개학식 = 겨울개학, .졸업식 = 졸업, .종업식 = 종업}
            Return 학사일정계산기.학년수업일수(c, 3, gongSet, New HashSet(Of Date)())
        End Function

        '수업일이 아니면(주말·공휴) 앞/뒤로 넘어간다(최대 14일). 못 찾으면 원래 날짜.
        Private Shared Function 수업일보정(d As Date, gongSet As ISet(Of Date), forward As Boolean) As Date
            ' Checks d and up to 14 further days in the chosen direction, 15 in all; for example a
            ' Saturday with forward set yields the following Monday unless that Monday is a
            ' holiday.
            Dim nd As Date = d
            For i = 0 To 14
                If nd.DayOfWeek <> DayOfWeek.Saturday AndAlso nd.DayOfWeek <> DayOfWeek.Sunday AndAlso Not gongSet.Contains(nd) Then Return nd
                nd = nd.AddDays(If(forward, 1, -1))
            Next
            Return d
        End Function

        '수업일만 세어 |n|번째 수업일로. n>0 뒤로, n<0 앞으로(최대 120일).
        Private Shared Function 수업일이동(d As Date, n As Integer, gongSet As ISet(Of Date)) As Date
            ' n = 0 returns d unchanged; from a Friday with no holidays, n = 1 gives the next
            ' Monday and n = -1 the Thursday, and the 120-step cap bounds the walk, returning
            ' wherever it stopped.
            Dim nd As Date = d, 남음 As Integer = Math.Abs(n)
            Dim 방향 As Integer = If(n > 0, 1, -1)
            Dim 보험 = 0
            While 남음 > 0 AndAlso 보험 < 120
                nd = nd.AddDays(방향) : 보험 += 1
                If nd.DayOfWeek <> DayOfWeek.Saturday AndAlso nd.DayOfWeek <> DayOfWeek.Sunday AndAlso Not gongSet.Contains(nd) Then 남음 -= 1
            End While
            Return nd
        End Function

        '내장 기본공휴일 최소 세트(설날·추석·부처님오신날은 매년 날짜가 달라 제외 — GongItems가 주 경로).
        Friend Shared Function 내장공휴일(yr As Integer) As List(Of Tuple(Of Date, String, String))
            ' Fixed-date holidays only; New Year's Day comes from the following calendar year
            ' because the school year runs into it.
            Dim l = New List(Of Tuple(Of Date, String, String))()
            l.Add(Tuple.Create(New Date(yr, 3, 1), "삼일절", ""))
            ' Two more fixed days are added only from this year on.
            If yr >= 2026 Then
                l.Add(Tuple.Create(New Date(yr, 5, 1), "노동절", ""))
                l.Add(Tuple.Create(New Date(yr, 7, 17), "제헌절", ""))
            End If
            l.Add(Tuple.Create(New Date(yr, 5, 5), "어린이날", ""))
            l.Add(Tuple.Create(New Date(yr, 6, 6), "현충일", ""))
            l.Add(Tuple.Create(New Date(yr, 8, 15), "광복절", ""))
            l.Add(Tuple.Create(New Date(yr, 10, 3), "개천절", ""))
            l.Add(Tuple.Create(New Date(yr, 10, 9), "한글날", ""))
            l.Add(Tuple.Create(New Date(yr, 12, 25), "성탄절", ""))
            l.Add(Tuple.Create(New Date(yr + 1, 1, 1), "신정", ""))
            Return l
        End Function

        ''' <summary>
        ''' A missing dictionary, missing key or Nothing value all give an empty string, which
        ''' ParseD turns into Nothing.
        ''' </summary>
        Private Shared Function GetV(d As Dictionary(Of String, String), k As String) As String
            Dim v As String = ""
            If d IsNot Nothing AndAlso d.TryGetValue(k, v) Then Return If(v, "")
            Return ""
        End Function

        '징검다리 후보: 3/8~다음 2월 말(12~2월 제외)의 평일 중, 앞뒤로 이어진 휴무에 공휴일이 있는 날.
        '재량휴업일 학교 수가 많은 순, 연휴가 긴 순, 날짜순으로 개수만큼.
        Public Shared Function 징검다리후보목록(cache As StatCache, 학년도 As Integer, 개수 As Integer) As List(Of Tuple(Of Date, Integer))
            ' Each entry pairs a weekday with the total length of the break it would close, that
            ' weekday included.
            Dim out As New List(Of Tuple(Of Date, Integer))()
            ' Only the server holiday list counts here, not the built-in set.
            If cache Is Nothing OrElse cache.GongItems Is Nothing OrElse 개수 <= 0 Then Return out
            If 학년도 < 2000 Then Return out
            Dim gongSet As New HashSet(Of Date)()
            For Each it In cache.GongItems
                Dim gd = ParseD(GetV(it, "날짜"))
                If gd.HasValue Then gongSet.Add(gd.Value)
            Next
            If gongSet.Count = 0 Then Return out
            '주말이거나 공휴인 날
            Dim isGong = Function(x As Date) x.DayOfWeek = DayOfWeek.Saturday OrElse x.DayOfWeek = DayOfWeek.Sunday OrElse gongSet.Contains(x)
            ' Scans from the 8th of the third month to the end of the next February, but the month
            ' check below leaves only March through November in play.
            Dim start As Date = New Date(학년도, 3, 8)
            Dim e As Date = New Date(학년도 + 1, 2, Date.DaysInMonth(학년도 + 1, 2))
            While Not start > e
                If start.Month = 12 OrElse start.Month = 1 OrElse start.Month = 2 Then
                    '12~2월은 겨울방학이라 건너뛴다.
                Else
                    '평일이면 앞뒤로 이어지는 휴무일을 모은다.
                    If Not isGong(start) Then
                        ' Collects the contiguous off days on both sides of this weekday; with a
                        ' Tuesday holiday, a Monday gathers Saturday and Sunday behind it and
                        ' Tuesday ahead, so the break would be 4 days.
                        Dim run As New List(Of Date)()
                        Dim b As Date = start.AddDays(-1)
                        While isGong(b)
                            run.Add(b)
                            b = b.AddDays(-1)
                        End While
                        Dim fw As Date = start.AddDays(1)
                        While isGong(fw)
                            run.Add(fw)
                            fw = fw.AddDays(1)
                        End While
                        ' A run of weekend days alone does not qualify; at least one listed
                        ' holiday must be in the run.
                        Dim j As Boolean = False
                        For Each x In run
                            If gongSet.Contains(x) Then
                                j = True
                                Exit For
                            End If
                        Next
                        If j Then out.Add(Tuple.Create(start, run.Count + 1))
                    End If
                End If
                start = start.AddDays(1)
            End While
            ' hist keeps, per date, the largest school count among discretionary-day rows.
            Dim hist As New Dictionary(Of Date, Integer)()
            Try
                Dim ids = cache.ItemStat("재량휴업일")
                If ids IsNot Nothing Then
                    For Each r In ids
                        Dim rd = ParseD(r.Item1)
                        If rd.HasValue Then
                            Dim key = rd.Value.Date
                            If Not hist.ContainsKey(key) OrElse hist(key) < r.Item4 Then hist(key) = r.Item4
                        End If
                    Next
                End If
            Catch
            End Try
            ' A candidate's support is the highest count on it or on any off day in its run, so a
            ' break is credited even when schools closed a different day of it.
            Dim 지지율 = Function(x As Date) As Integer
                          Dim m As Integer = 0
                          Dim v As Integer
                          If hist.TryGetValue(x.Date, v) Then m = v
                          Dim before As Date = x.AddDays(-1)
                          While isGong(before)
                              If hist.TryGetValue(before.Date, v) AndAlso v > m Then m = v
                              before = before.AddDays(-1)
                          End While
                          Dim after As Date = x.AddDays(1)
                          While isGong(after)
                              If hist.TryGetValue(after.Date, v) AndAlso v > m Then m = v
                              after = after.AddDays(1)
                          End While
                          Return m
                      End Function
            Dim best As New Dictionary(Of Date, Integer)()
            For Each c In out
                best(c.Item1.Date) = 지지율(c.Item1)
            Next
            ' Sort key: support descending, then break length descending, then earlier date first.
            out.Sort(Function(a, b) If(best(a.Item1.Date) <> best(b.Item1.Date), best(b.Item1.Date).CompareTo(best(a.Item1.Date)),
                   If(b.Item2 <> a.Item2, b.Item2.CompareTo(a.Item2), a.Item1.CompareTo(b.Item1))))
            If out.Count > 개수 Then out = out.GetRange(0, 개수)
            Return out
        End Function

        ''' <summary>
        ''' Returns up to 개수 weekday dates not on the server holiday list: bridge days first, then
        ''' statistical dates within one year of the school year, then previous-year dates moved to
        ''' the same month and day.
        ''' </summary>
        Public Shared Function 재량후보(cache As StatCache, 연도 As String, 개수 As Integer) As List(Of Date)
            Dim out As New List(Of Date)()
            If cache Is Nothing OrElse 개수 <= 0 Then Return out
            Dim 학년도 As Integer = CInt(Val(연도))
            If 학년도 < 2000 Then 학년도 = Date.Now.Year
            Dim 기존 As New HashSet(Of Date)()
            If cache.GongItems IsNot Nothing Then
                For Each it In cache.GongItems
                    Dim gd = ParseD(GetV(it, "날짜"))
                    If gd.HasValue Then 기존.Add(gd.Value)
                Next
            End If
            Dim add = Sub(v As Date)
                          If out.Count >= 개수 Then Exit Sub
                          If v.DayOfWeek = DayOfWeek.Saturday OrElse v.DayOfWeek = DayOfWeek.Sunday Then Exit Sub
                          ' Duplicates across the three sources are dropped here.
                          If 기존.Contains(v) OrElse out.Contains(v) Then Exit Sub
                          out.Add(v)
                      End Sub
            '징검다리 후보를 먼저
            For Each c In 징검다리후보목록(cache, 학년도, 개수)
                add(c.Item1)
            Next
            Dim ids = cache.ItemStat("재량휴업일")
            If ids IsNot Nothing Then
                For Each r In ids
                    If out.Count >= 개수 Then Exit For
                    Dim d = ParseD(r.Item1)
                    If Not d.HasValue Then Continue For
                    Dim dv = d.Value
                    If dv.Year < 학년도 - 1 OrElse dv.Year > 학년도 + 1 Then Continue For
                    add(dv)
                Next
            End If
            If out.Count < 개수 Then
                Dim lastRows = cache.ItemStat작년("재량휴업일")
                If lastRows IsNot Nothing Then
                    For Each r In lastRows
                        If out.Count >= 개수 Then Exit For
                        Dim d = ParseD(r.Item1)
                        If Not d.HasValue Then Continue For
                        ' Unlike 작년보충, the previous-year date keeps its day number rather than its
                        ' weekday position, and the weekend check in add filters the result.
                        Dim 대상 = If(d.Value.Month >= 3, 학년도, 학년도 + 1)
                        ' Skips a day that does not exist in the target month, such as the 29th of
                        ' February in a common year.
                        If d.Value.Day > Date.DaysInMonth(대상, d.Value.Month) Then Continue For
                        add(New Date(대상, d.Value.Month, d.Value.Day))
                    Next
                End If
            End If
            Return out
        End Function

        ''' <summary>
        ''' Lists date, school count and percent for each in-window row of an item in list order,
        ''' with percent relative to the window total.
        ''' </summary>
        Public Shared Function 후보목록(cache As StatCache, 항목 As String, 연도 As String) As List(Of Tuple(Of Date, Integer, Double))
            Dim out As New List(Of Tuple(Of Date, Integer, Double))()
            If cache Is Nothing Then Return out
            Dim 학년도 As Integer = CInt(Val(연도))
            If 학년도 < 2000 Then 학년도 = Date.Now.Year
            Dim rows = cache.ItemStat(항목)
            If rows Is Nothing Then Return out
            Dim total As Integer = 0
            For Each r In rows
                Dim d = ParseD(r.Item1)
                If d.HasValue AndAlso d.Value.Year >= 학년도 - 1 AndAlso d.Value.Year <= 학년도 + 1 Then total += r.Item4
            Next
            For Each r In rows
                Dim d = ParseD(r.Item1)
                If d.HasValue AndAlso d.Value.Year >= 학년도 - 1 AndAlso d.Value.Year <= 학년도 + 1 Then
                    out.Add(Tuple.Create(d.Value, r.Item4, If(total > 0, Math.Round(r.Item4 / total * 100.0, 1), 0.0)))
                End If
            Next
            Return out
        End Function

        Private Shared Function ParseD(s As String) As Date?
            ' Separators are removed and the first eight characters are read as year, month and
            ' day, so any text after them is ignored.
            Dim t As String = (If(s, "")).Trim().Replace(".", "").Replace("-", "").Replace("/", "")
            If t.Length < 8 Then Return Nothing
            ' Non-digit characters or an impossible date throw inside the Try and give Nothing.
            Try
                Return New Date(CInt(t.Substring(0, 4)), CInt(t.Substring(4, 2)), CInt(t.Substring(6, 2)))
            Catch
                Return Nothing
            End Try
        End Function

    End Class
End Namespace
