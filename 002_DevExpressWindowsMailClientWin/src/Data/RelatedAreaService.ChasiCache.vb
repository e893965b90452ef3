Imports System.Text
Imports System.Text.RegularExpressions
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Common

Namespace Data
Partial Public Module RelatedAreaService
    '=====================================================================
    ' 연관영역 자동 추가 — v2
    '----------------------------------------------------------------------
    ' 비개발자용:
    ' "연관영역 자동 추가"를 누르면 전국사전(제안) 근거를 모아서
    ' 체크 표시할 수 없으면 안 들어가고, 체크 표시할 수 있으면
    ' 어느 영역으로 들어가고 왜 들어가는지 미리 보여줍니다.
    ' 목표보다 많은 경우만 약한 배정을 지우고, 사전 근거가 없는
    ' 기존 배정은 자동으로 건드리지 않습니다.
    '=====================================================================

    ' SubjectDateMapper 결과 캐시 (날짜 라벨용).
    '   같은 (thak, ban, 연도) 안에서 매번 SubjectDateMapper를 새로 만들면
    '   비싸서 (DB I/O + 분류 연산), 한 번 만든 dictionary를
    '   만들어 두고 재사용한다.

    Private Function GetChasiDateMap(thak As Integer, 연도 As String) As Dictionary(Of String, String)
        '   키: "학기|교과코드|id" → 날짜 문자열 ("5월4일(월), 5월11일(월)")
        '   같은 (학기, 교과) 안에서 행이 나오는 순서대로 해당 (학기, 교과)의 날짜를 채운다.
        Dim ban As Integer = AppSettings.gBan
        ' The key includes AppSettings.gBan, so changing 반 rebuilds the map even when the row
        ' cache key (학년|연도) stays the same.
        Dim cacheKey As String = CStr(thak) & "|" & CStr(ban) & "|" & 연도
        SyncLock _chasiLock
            ' The lock guards only the read. Two callers may build concurrently, and the last one
            ' stored wins.
            If _dateMap IsNot Nothing AndAlso _dateMapKey = cacheKey Then Return _dateMap
        End SyncLock
        '   GetChasiRowsCached 결과에는 "날짜" 필드가 없으므로 별도로 SubjectDateMapper를 1번 호출.
        Dim map As New Dictionary(Of String, String)(StringComparer.Ordinal)
        Try
            Dim mapper As New DevExpress.WindowsMailClient.Win.Modules.Weekly.SubjectDateMapper(thak, ban, 연도, AppSettings.gBaSeulJeulSplit)
            '   "학기|교과코드" 그룹의 새 차시 날짜 리스트
            Dim dateByGroup As New Dictionary(Of String, List(Of String))(StringComparer.Ordinal)
            '   "학기|교과코드" 가 같은 행이 나오는 순서 (0-based)
            Dim rowIndexByGroup As New Dictionary(Of String, Integer)(StringComparer.Ordinal)
            For Each r As DataRow In GetChasiRowsCached(thak, 연도).Rows
                ' Only rows whose 출처 is "기" receive a date label.
                If r("출처").ToString() <> "기" Then Continue For
                Dim chasiGrpBase As String = r("학기").ToString()
                Dim chasiGrpSubject As String = r("교과코드").ToString()
                Dim grpKey As String = chasiGrpBase & "|" & chasiGrpSubject
                Dim idx As Integer = 0
                ' idx is this row's position among rows of the same 학기|교과코드 group. It picks the
                ' idx-th date, so labels depend on the row order of GetChasiRowsCached, and rows
                ' past the date count get no label.
                rowIndexByGroup.TryGetValue(grpKey, idx)
                rowIndexByGroup(grpKey) = idx + 1
                Dim dates As List(Of String) = Nothing
                If Not dateByGroup.TryGetValue(grpKey, dates) Then
                    Try
                        ' A group whose lookup throws is cached with an empty list, so the mapper
                        ' is not called again for the other rows of that group.
                        dates = mapper.DatesFor(chasiGrpBase, chasiGrpSubject)
                    Catch
                        dates = New List(Of String)()
                    End Try
                    dateByGroup(grpKey) = dates
                End If
                If dates IsNot Nothing AndAlso idx < dates.Count Then
                    '   key 는 행의 id 기반으로 매핑.
                    Dim id As String = r("id").ToString()
                    map(grpKey & "|" & id) = dates(idx)
                End If
            Next
        Catch
            '   실패해도 라벨은 빈 문자열로 대체. 앱 크래시 방지.
            Return map
        End Try
        ' The map is stored only when building finished without an error, and stays cached
        ' until InvalidateChasiCache runs.
        SyncLock _chasiLock
            _dateMap = map
            _dateMapKey = cacheKey
        End SyncLock
        Return map
    End Function

    Private Sub EnsureChasiHook()
        If _chasiHooked Then Return
        ' The flag is set before subscribing, so a failed AddHandler is not retried and the
        ' handler is attached at most once.
        _chasiHooked = True
        Try
            AddHandler LanleNixDb.교육과정Changed,
                AddressOf InvalidateChasiCache
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' 차시 행을 (학년, 연도) 별 캐시로 가져온다. 교육과정이 변경되면
    ''' LanleNixDb.교육과정Changed 구독 핸들러가 캐시를 무효화한다.
    ''' </summary>
    Private Function GetChasiRowsCached(thak As Integer, 연도 As String) As DataTable
        EnsureChasiHook()
        Dim key As String = thak.ToString() & "|" & 연도
        SyncLock _chasiLock
            If _chasiCache IsNot Nothing AndAlso _chasiCacheKey = key Then
                _chasiCacheHit = True
                Return _chasiCache
            End If
        End SyncLock
        _chasiCacheHit = False
        Dim dt = DevExpress.WindowsMailClient.Win.Modules.CurriculumSeedBuilder.GetCurri2ChasiRows(thak, "전체", "", 연도)
        ' For 학년 1 and 2, seed rows with 교과코드 바, 슬 or 즐 are dropped before the unified rows are
        ' appended.
        If thak <= 2 Then
            ' Iterates backwards so RemoveAt does not shift rows that are still to be checked.
            For i As Integer = dt.Rows.Count - 1 To 0 Step -1
                Dim bb As String = If(dt.Rows(i)("교과코드") Is DBNull.Value, "", dt.Rows(i)("교과코드").ToString())
                If bb = "바" OrElse bb = "슬" OrElse bb = "즐" Then dt.Rows.RemoveAt(i)
            Next
        End If
        ' Unified rows go after the seed rows, which fixes the per-group order used for date
        ' labels.
        Dim merged As DataTable = GetAllCurriculumUnified(thak, "전체", "", 연도)
        For Each r As DataRow In merged.Rows
            dt.ImportRow(r)
        Next
        SyncLock _chasiLock
            _chasiCache = dt
            _chasiCacheKey = key
        End SyncLock
        Return dt
    End Function


    ''' <summary>
    ''' 학기 필터 · 교과코드 필터에 맞지 않는 행은 제외한다. (빈 문자열 = 전체)
    ''' </summary>
    Private Function MatchesFilter(row As DataRow, 학기필터 As String, 교과코드필터 As String) As Boolean
        Dim 학기 As String = If(학기필터, "").Trim()
        If 학기 <> "" AndAlso 학기 <> "전체" Then
            If row("학기").ToString() <> 학기 Then Return False
        End If
        Dim 교과 As String = If(교과코드필터, "").Trim()
        If 교과 <> "" AndAlso 교과 <> "전과목" Then
            If row.Table.Columns.Contains("교과코드") Then
                If row("교과코드").ToString() <> 교과 Then Return False
            Else
                ' A subject filter on a table without a 교과코드 column excludes every row.
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' 교육과정이 변경되면 호출되어,
    ''' 차시 행과 날짜 라벨 매핑 캐시를 모두 무효화한다.
    ''' </summary>
    Public Sub InvalidateChasiCache()
        ' While _suppressInvalidate is set, change events leave both caches in place.
        If _suppressInvalidate Then Return
        SyncLock _chasiLock
            _chasiCache = Nothing
            _chasiCacheKey = ""
            _dateMap = Nothing
            _dateMapKey = ""
        End SyncLock
    End Sub

    Private Function SlotHasArea(st As AutoRowState, areaKey As String) As Boolean
        ' An empty key never matches, even against empty slots.
        If areaKey = "" Then Return False
        Dim values() As String = {st.RelatedArea1, st.RelatedArea2, st.RelatedArea3}
        For Each v As String In values
            If StripBuho(If(v, "").Trim()) = areaKey Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' 목표보다 많은 경우에만 제거 후보를 고른다.
    ''' 근거 없는 배정은 가장 뒤 순위로 두고 따로 센다.
    ''' </summary>
    Private Sub CollectRemovals(nm As String, thak As Integer, states As List(Of AutoRowState),
        needRemove As Integer, dictMap As Dictionary(Of String, List(Of String)),
        guardVocab As List(Of String), result As AutoAddResult)
        If needRemove <= 0 Then Return
        Dim nmD As String = Despace(nm)
        Dim coreNS As String = CoreKeyNS(nm)
        ' The core key is used only when it has at least 3 characters and differs from the
        ' despaced name. Otherwise every full hit would also score again as a core hit.
        Dim hasCore As Boolean = coreNS.Length >= 3 AndAlso coreNS <> nmD
        Dim hasGuard As Boolean = False
        Dim dictTopicRank As Dictionary(Of String, Tuple(Of Integer, Integer, Integer)) = GetDictTopicRank(thak, nm, hasGuard)
        Dim cands As New List(Of AreaCand)()
        Dim idxGuess As String = StripBuho(nm).Trim()
        Dim ii As Integer = -1
        For Each st In states
            ii += 1
            If Not SlotHasArea(st, idxGuess) Then Continue For
            Dim inBaseF As Boolean = HasStandaloneHit(st.baseNS, st.baseText, st.baseMap, nmD, guardVocab)
            Dim inBaseC As Boolean = hasCore AndAlso HasStandaloneHit(st.baseNS, st.baseText, st.baseMap, coreNS, guardVocab)
            Dim inHaekF As Boolean = HasStandaloneHit(st.CompetencyNoSpace, st.Competency, st.haekMap, nmD, guardVocab)
            Dim inHaekC As Boolean = hasCore AndAlso HasStandaloneHit(st.CompetencyNoSpace, st.Competency, st.haekMap, coreNS, guardVocab)
            Dim inDict As Boolean = False
            Dim stj As String = If(st.주제, "").Trim()
            If stj <> "" AndAlso dictMap.ContainsKey(stj) Then inDict = dictMap(stj).Contains(nm)
            ' ★ 주제별 사전 순위 기준
            Dim inDictTopic As Boolean = False
            Dim dSchools As Integer = 0
            Dim dHolders As Integer = 0
            If dictTopicRank IsNot Nothing AndAlso dictTopicRank.Count > 0 Then
                Dim tk As String = DictTopicKey(st.주제)
                Dim topicRank As Tuple(Of Integer, Integer, Integer) = Nothing
                ' Topic keys shorter than 2 characters never count as a dictionary-topic hit.
                If tk.Length >= 2 AndAlso dictTopicRank.TryGetValue(tk, topicRank) Then
                    inDictTopic = True
                    dSchools = topicRank.Item2
                    dHolders = topicRank.Item3
                End If
            End If
            ' 제거 우선 점수
            Dim sc As Integer = 0
            If inBaseF Then sc += 100
            If inBaseC Then sc += 60
            If inHaekF Then sc += 100
            If inHaekC Then sc += 60
            If inDict Then sc += 50
            If inDictTopic Then sc += 45
            ' A slot with no timetable date gets -1000, which overrides any evidence points, so
            ' unscheduled slots are always removed first.
            If Not st.hasDate Then sc = -1000
            ' A score of 0 means no evidence at all; 100000 puts these last, but they are still
            ' removed (and counted as hand-kept) when weaker slots cannot cover needRemove.
            If sc = 0 Then sc = 100000   ' 근거 없는 배정 — 가장 뒤 순위
            cands.Add(New AreaCand With {
                .State = st, .idx = ii, .score = sc,
                .hitBaseFull = inBaseF, .hitBaseCore = inBaseC,
                .hitHaekFull = inHaekF, .hitHaekCore = inHaekC,
                .inBase = (inBaseF OrElse inBaseC), .inHaek = (inHaekF OrElse inHaekC),
                .inDict = inDict, .inDictTopic = inDictTopic,
                .dictSchools = dSchools, .dictHolders = dHolders})
        Next
        ' Lower scores are removed first. For example, a dictionary-topic-only slot (45) goes
        ' before a base-text full hit (100), and a base-core plus dictionary slot (110) before a
        ' full base-plus-competency slot (200). On equal scores the later row (higher idx) goes
        ' first.
        cands.Sort(Function(x, y)
                        If x.score <> y.score Then Return x.score.CompareTo(y.score)
                        Return y.idx.CompareTo(x.idx)
                    End Function)
        Dim removed As Integer = 0, handKept As Integer = 0
        For Each c In cands
            ' If fewer candidates exist than needRemove, every slot holding this area ends up in
            ' Removed.
            If removed >= needRemove Then Exit For
            Dim why As String
            If c.score = 100000 Then
                handKept += 1
                why = "배정 근거 없음(직접 넣으신 것일 수 있음)"
            ElseIf Not c.State.hasDate Then
                why = "시간표 미배치"
            ElseIf c.inDictTopic AndAlso Not c.inBase AndAlso Not c.inHaek AndAlso Not c.inDict Then
                why = "전국사전 단독(간접 근거)"
            ElseIf c.inDict AndAlso Not c.inBase AndAlso Not c.inHaek Then
                why = "전국사전 추천"
            ElseIf c.hitBaseCore OrElse c.hitHaekCore Then
                why = "핵심어만 일치"
            Else
                why = "목표 초과분"
            End If
            Dim pi As PendingItem = MakePendingItem(nm, c.State, why)
            pi.동작 = "제거"
            result.Removed.Add(pi)
            removed += 1
        Next
        If removed > 0 Then result.ByAreaRemoved(nm) = removed
        If handKept > 0 Then result.ByAreaHandKept(nm) = handKept
    End Sub

    ''' <summary>
    ''' ByArea(영역명→건수)를 상위 10개 영역까지만 한 줄 요약으로 만든다.
    ''' </summary>
    Private Function AreaBreakdown(byArea As Dictionary(Of String, Integer)) As String
        If byArea Is Nothing OrElse byArea.Count = 0 Then Return ""
        ' Zero-count areas are dropped. Ties keep a stable order by name.
        Dim sorted = byArea.Where(Function(k) k.Value > 0).
                            OrderByDescending(Function(k) k.Value).
                            ThenBy(Function(k) k.Key).ToList()
        If sorted.Count = 0 Then Return ""
        Dim parts As New List(Of String)()
        For Each kv In sorted.Take(10)
            parts.Add(StripBuho(kv.Key).Trim() & " " & kv.Value)
        Next
        ' For example, with 13 non-zero areas, 10 are listed followed by "외 3개 영역".
        Dim more As String = If(sorted.Count > 10, "  외 " & (sorted.Count - 10) & "개 영역", "")
        Return "       " & String.Join(" · ", parts) & more
    End Function

    ''' <summary>
    ''' 지정한 영역(areaName)과 전체에 대한 "정리하기" 안내 문구를 만든다.
    ''' </summary>
    Public Function BuildAdjustPlanText(r As AutoAddResult, areaName As String) As String
        Dim sb As New StringBuilder()
        Dim addTotal As Integer = r.TotalMapped
        Dim removeTotal As Integer = r.Removed.Count

        ' 헤더: 영역의 편성 / 기준 시간을 한 줄로 요약
        If areaName <> "" Then
            ' A missing area reads as 0 hours. A quota of 0 omits the "/ 기준" part.
            Dim qVal As Integer = If(r.ByAreaQuota.ContainsKey(areaName), r.ByAreaQuota(areaName), 0)
            Dim exVal As Integer = If(r.ByAreaExisting.ContainsKey(areaName), r.ByAreaExisting(areaName), 0)
            sb.Append("[" & StripBuho(areaName) & "]  편성 " & exVal & "시간")
            If qVal > 0 Then sb.Append(" / 기준 " & qVal & "시간")
            sb.AppendLine()
        End If

        ' 본문: 무엇을 할 수 있는지 먼저 보여준다.
        If addTotal > 0 Then
            sb.AppendLine((If(areaName = "", CStr(r.ByArea.Count) & "개 영역에 ", "")) & addTotal & "차시를 넣습니다.")
        Else
            sb.AppendLine("넣을 것이 없습니다.")
        End If
        If removeTotal > 0 Then sb.AppendLine(removeTotal & "차시를 뺍니다.")

        If r.ShortageNotes.Count > 0 Then
            Dim shortTotal As Integer = 0
            For Each sn As String In r.ShortageNotes
                ' Sums the number before "부족" in each note, e.g. "3 부족" and "2부족" give 5. Notes
                ' without that pattern add nothing. Appending "" turns Nothing into an empty
                ' string.
                Dim m As Match = Regex.Match(sn & "", "(\d+)\s*부족")
                If m.Success Then shortTotal += Integer.Parse(m.Groups(1).Value)
            Next
            If shortTotal > 0 Then
                sb.AppendLine(r.ShortageNotes.Count & "개 영역은 맞는 차시가 없어 기준보다 " & shortTotal & "차시 모자랍니다.")
            End If
        End If

        Dim handTotal As Integer = 0
        For Each kv As KeyValuePair(Of String, Integer) In r.ByAreaHandKept
            handTotal += kv.Value
        Next
        If handTotal > 0 Then
            sb.AppendLine("근거 없는 기존 배정 " & handTotal & "건은 다음 화면에서 지울 것만 고릅니다.")
        End If

        ' 영역이 지정된 경우 적용 후 결과 한 줄 덧붙임
        If areaName <> "" AndAlso r.ByAreaQuota.ContainsKey(areaName) AndAlso r.ByAreaQuota(areaName) > 0 Then
            Dim exVal As Integer = If(r.ByAreaExisting.ContainsKey(areaName), r.ByAreaExisting(areaName), 0)
            ' Uses the overall TotalMapped and all removals, not per-area counts. For example, 10
            ' existing + 3 added - 1 removed shows "10 → 12".
            sb.AppendLine("적용하면 " & exVal & " → " & (exVal + addTotal - removeTotal) & "시간이 됩니다.")
        End If

        sb.AppendLine()
        sb.AppendLine("다음 화면에서 체크한 것만 적용됩니다. 계속할까요?")
        Return sb.ToString()
    End Function

End Module
End Namespace
