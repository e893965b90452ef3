' Assigns related areas to the lesson and event rows of one grade (thak) until each area reaches
' the hour quota from its master list. It reads the areas and quotas and loads the filtered rows.
' For each in-scope area, in longest-name-first order, it either collects removals when the area
' is over quota or scores the dated rows and fills the first empty slot of the best ones. In
' dry-run mode it then tries three relaxation stages on any remaining shortfall and returns a
' preview. Otherwise it saves the additions, syncs changed curriculum rows and applies the
' removals, in that order. The AutoRowState objects are shared and changed in memory across all
' areas, so areas handled earlier take slots before later ones.
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Data

    Partial Public Module RelatedAreaService

        ''' <summary>학습주제·성취기준·전국사전을 근거로 차시에 관련영역을 자동 배정한다.
        ''' dryRun 이면 저장하지 않고 미리보기 결과만 돌려준다.</summary>
        Public Function AutoAddByTopic(thak As Integer, 학기필터 As String, 교과코드필터 As String, Optional 연도 As String = "", Optional dryRun As Boolean = False, Optional 영역필터 As String = "", Optional progress As Action(Of String, Integer, Integer) = Nothing, Optional 영역목록 As List(Of String) = Nothing) As AutoAddResult
            ' Collects every count, pending item, note and message; each early return hands back
            ' whatever has been filled in so far.
            Dim result As New AutoAddResult()
            Dim rows As List(Of AutoRowState)
            ' An empty year falls back to the application-wide year setting.
            If 연도 = "" Then 연도 = AppSettings.gYear
            Dim areaFilter As String = StripBuho(If(영역필터, "")).Trim()
            Dim targetAreas As New HashSet(Of String)(StringComparer.Ordinal)

            ' An explicit area list takes priority over the single-area filter, which is used only
            ' when the list gives no non-empty key. When targetAreas stays empty, every master
            ' area is processed.
            If 영역목록 IsNot Nothing Then
                For Each listed As String In 영역목록
                    Dim listedKey As String = StripBuho(If(listed, "")).Trim()
                    If listedKey <> "" Then targetAreas.Add(listedKey)
                Next
            End If
            If targetAreas.Count = 0 AndAlso areaFilter <> "" Then targetAreas.Add(areaFilter)

            ' A no-op callback lets every later progress call skip a null check.
            If progress Is Nothing Then
                progress = Sub(t As String, c As Integer, n As Integer)
                           End Sub
            End If

            progress("차시 자료를 읽고 있습니다…", 0, 0)
            ' Builds the distinct area list and the quota map from the master rows. The first row
            ' for a trimmed area name wins, and blank names are skipped. An hours value that is
            ' DBNull or non-numeric becomes 0, and a negative value is clamped to 0. A quota of 0
            ' later means the area has no target at all.
            Dim master As DataTable = GetMasterList(thak)
            Dim areas As New List(Of String)
            Dim quotaMap As New Dictionary(Of String, Integer)(StringComparer.Ordinal)
            For Each mr As DataRow In master.Rows
                Dim areaName As String = mr("영역명").ToString().Trim()
                If areaName = "" OrElse areas.Contains(areaName) Then Continue For
                areas.Add(areaName)
                Dim hours As Integer = 0
                Integer.TryParse(If(mr("시수") Is DBNull.Value, "", mr("시수").ToString().Trim()), hours)
                If hours < 0 Then hours = 0
                quotaMap(areaName) = hours
            Next

            ' With no master areas there is nothing to match against, so the method stops before
            ' loading any rows.
            If areas.Count = 0 Then
                result.Message = "관련영역 마스터가 비어 있습니다."
                Return result
            End If

            rows = New List(Of AutoRowState)
            Dim dateMap As Dictionary(Of String, String) = GetChasiDateMap(thak, 연도)
            Dim noDate As Integer = 0
            ' Rows outside the semester and subject filters, and rows that BuildRowState returns
            ' as Nothing, never enter rows.
            For Each cr As DataRow In GetChasiRowsCached(thak, 연도).Rows
                If Not MatchesFilter(cr, 학기필터, 교과코드필터) Then Continue For
                Dim rowState As AutoRowState = BuildRowState(cr)
                If rowState Is Nothing Then Continue For
                ' 기 행은 날짜가 비어 있으면 시간표 배치 날짜로 채운다
                If If(rowState.날짜, "") = "" AndAlso rowState.출처 = "기" Then
                    Dim mappedDate As String = ""
                    ' The timetable date map is keyed as semester|subject code|row id. Only rows
                    ' from source "기" that have no date of their own are filled from it.
                    If dateMap.TryGetValue(rowState.학기 & "|" & rowState.교과코드 & "|" & CStr(rowState.id), mappedDate) Then rowState.날짜 = mappedDate
                End If
                ' Undated rows stay in rows so their existing slots are still counted. They are
                ' excluded from every assignment pass below.
                rowState.hasDate = If(rowState.날짜, "").Trim() <> ""
                If Not rowState.hasDate Then noDate += 1
                rows.Add(rowState)
            Next

            ' Only dated rows can receive new areas. For example, 40 rows with 6 undated gives 34
            ' targets and NoDateSkipped = 6.
            Dim targetCount As Integer = rows.Count - noDate
            result.NoDateSkipped = noDate
            progress("차시 자료 " & CStr(rows.Count) & "개" & If(_chasiCacheHit, " (이미 읽어 둔 것 사용)", " 읽음"), 0, 0)
            progress("적용 날짜 확인 — 배정 대상 " & CStr(targetCount) & "차시" & If(noDate > 0, " (시간표 미배치 " & CStr(noDate) & "차시는 추가 대상에서 제외)", ""), 0, 0)

            ' Two different early exits: no rows at all, or rows that exist but none of them has a
            ' date.
            If rows.Count = 0 Then
                result.Message = "대상 차시/행사가 없습니다."
                Return result
            End If

            If targetCount = 0 AndAlso noDate > 0 Then
                result.Message = "적용 날짜가 있는 차시가 없습니다." & vbCrLf & "연간시간표에 배치되지 않은 차시 " & CStr(noDate) & "건은 배정해도 실제 수업이 없어 제외했습니다." & vbCrLf & "먼저 [연간시간표]에서 차시를 배치해 주세요."
                Return result
            End If

            ' 전국 사전: 학습주제 → 다른 학교들이 배정한 영역 목록
            progress("전국 사전을 조회하고 있습니다…", 0, 0)
            Dim dictMap As New Dictionary(Of String, List(Of String))(StringComparer.Ordinal)
            ' Builds dictMap from the server dictionary: trimmed topic to the local area names
            ' other schools assigned, in dictionary order. Any exception is swallowed and leaves
            ' dictMap with whatever was built before it, so the run continues on text matching
            ' alone.
            Try
                If EduApiClient.UseServerApi() Then
                    Dim topics As New List(Of String)
                    Dim seenTopics As New HashSet(Of String)(StringComparer.Ordinal)
                    For Each topicRow As AutoRowState In rows
                        Dim topic As String = If(topicRow.주제, "").Trim()
                        ' Topics are sent once each, and topics shorter than 2 characters are
                        ' skipped.
                        If topic.Length >= 2 AndAlso seenTopics.Add(topic) Then topics.Add(topic)
                    Next
                    If topics.Count > 0 Then
                        ' Maps each normalized area name back to its master name. When two master
                        ' areas normalize to the same key, the first one keeps it, so dictionary
                        ' names resolve to a single local area.
                        Dim normToArea As New Dictionary(Of String, String)(StringComparer.Ordinal)
                        Dim normNames As New List(Of String)
                        For Each masterArea As String In areas
                            Dim normName As String = NormKanDictName(masterArea)
                            If normName <> "" AndAlso Not normToArea.ContainsKey(normName) Then
                                normToArea(normName) = masterArea
                                normNames.Add(normName)
                            End If
                        Next
                        ' Reaching this line means the call returned without throwing, which is
                        ' what marks the dictionary as reachable for the final message.
                        Dim matched As Dictionary(Of String, List(Of String)) = EduApiClient.KanDictMatch(thak, "", topics, normNames)
                        result.DictApiOk = True
                        ' Translates each topic's dictionary names into local master names and
                        ' drops duplicates while keeping their order. Position in the list is
                        ' later used as the rank.
                        For Each entry As KeyValuePair(Of String, List(Of String)) In matched
                            Dim topicAreas As New List(Of String)
                            Dim seenAreas As New HashSet(Of String)(StringComparer.Ordinal)
                            For Each dictName As String In entry.Value
                                Dim dictNorm As String = NormKanDictName(dictName)
                                If normToArea.ContainsKey(dictNorm) Then
                                    Dim localArea As String = normToArea(dictNorm)
                                    If seenAreas.Add(localArea) Then topicAreas.Add(localArea)
                                End If
                            Next
                            ' Topics with no name that resolves locally are left out, so
                            ' DictTopics counts only topics that are usable.
                            If topicAreas.Count > 0 Then dictMap(entry.Key) = topicAreas
                        Next
                    End If
                End If
            Catch dictEx As Exception
            End Try

            result.DictTopics = dictMap.Count
            progress("전국 사전 조회 — 학습주제 " & CStr(dictMap.Count) & "개에 배정 사례 있음", 0, 0)

            ' 영역별 기존 배정 수
            Dim existing As New Dictionary(Of String, Integer)(StringComparer.Ordinal)
            ' Counts current assignments per area from all three slots of every row, including
            ' undated ones. Each slot is matched to the first area whose stripped name equals it.
            ' Slots naming an area that is not in the master list are ignored, and a row holding
            ' the same area in two slots counts twice.
            For Each existingArea As String In areas
                existing(existingArea) = 0
            Next
            For Each countRow As AutoRowState In rows
                For Each slot As String In New String() {countRow.RelatedArea1, countRow.RelatedArea2, countRow.RelatedArea3}
                    Dim slotKey As String = StripBuho(If(slot, "")).Trim()
                    If slotKey = "" Then Continue For
                    For Each countArea As String In areas
                        If StripBuho(countArea).Trim() = slotKey Then
                            existing(countArea) += 1
                            Exit For
                        End If
                    Next
                Next
            Next

            ' 긴 영역명부터 매칭
            areas.Sort(Function(x, y) y.Length.CompareTo(x.Length))
            ' The sort above puts longer area names first, both for the guard vocabulary and for
            ' the order in which areas claim free slots. List.Sort is not stable, so areas of
            ' equal length may come out in any order.
            Dim vocab As List(Of String) = BuildGuardVocab(areas)
            ' Holds, per area, the (source, id) pairs of rows outside the curriculum. Curriculum
            ' rows are saved through the changed flag and the curriculum sync instead.
            Dim rowsToApply As New Dictionary(Of String, List(Of Tuple(Of String, Integer)))(StringComparer.Ordinal)
            Dim totalAdded As Integer = 0
            Dim shortage As New Dictionary(Of String, Integer)(StringComparer.Ordinal)
            Dim areaIndex As Integer = 0
            ' Sets the progress denominator: the number of targeted areas, or every master area
            ' when none is targeted.
            Dim areaTotal As Integer = If(targetAreas.Count > 0, targetAreas.Count, areas.Count)

            For Each area As String In areas
                If String.IsNullOrEmpty(area) Then Continue For
                Dim areaKey As String = StripBuho(area).Trim()
                ' Areas outside the target set are skipped entirely. They get no quota or existing
                ' entries in the result.
                If targetAreas.Count > 0 AndAlso Not targetAreas.Contains(areaKey) Then Continue For
                areaIndex += 1
                progress("차시를 매칭하고 있습니다… (" & areaKey & ")", areaIndex, areaTotal)

                ' In targeted mode, rows that already hold the area are listed as "기존" so the
                ' preview can show them next to the new ones.
                If targetAreas.Count > 0 Then
                    For Each existingRow As AutoRowState In rows
                        If StripBuho(If(existingRow.RelatedArea1, "")).Trim() = areaKey OrElse StripBuho(If(existingRow.RelatedArea2, "")).Trim() = areaKey OrElse StripBuho(If(existingRow.RelatedArea3, "")).Trim() = areaKey Then
                            result.ExistingRows.Add(MakePendingItem(area, existingRow, "기존"))
                        End If
                    Next
                End If

                ' need is the quota minus the existing count. Quota 10 with 7 existing gives need
                ' 3. Quota 10 with 12 existing gives need -2, which sends 2 rows to removal. Quota
                ' 0 gives Integer.MaxValue, so every qualifying row is filled.
                Dim quota As Integer = If(quotaMap.ContainsKey(area), quotaMap(area), 0)
                Dim need As Integer = If(quota > 0, quota - existing(area), Integer.MaxValue)
                result.ByAreaQuota(area) = quota
                result.ByAreaExisting(area) = existing(area)

                If quota > 0 AndAlso need < 0 Then
                    ' 목표 초과 → 제거 후보 수집
                    CollectRemovals(area, thak, rows, 0 - need, dictMap, vocab, result)
                Else
                    ' An area that exactly meets its quota has need 0 and gets no additions.
                    If Not (need > 0) Then Continue For

                    ' The core key is searched as well only when it has at least 3 characters and
                    ' differs from the despaced full name. Otherwise it would just repeat the
                    ' full-name test.
                    Dim areaNS As String = Despace(area)
                    Dim coreNS As String = CoreKeyNS(area)
                    Dim useCore As Boolean = coreNS.Length >= 3 AndAlso coreNS <> areaNS
                    Dim areaStrip As String = StripBuho(area).Trim()
                    Dim added As Integer = 0
                    Dim subjectCount As Integer = 0
                    Dim hangsaCount As Integer = 0
                    Dim gojeongCount As Integer = 0
                    Dim achievementOnly As Integer = 0
                    Dim dictOnlyCount As Integer = 0
                    Dim dictOk As Boolean = False
                    ' Fetches the per-area topic ranking (rank, schools, holders) that is used
                    ' when a row has no direct hit. A successful fetch also marks the dictionary
                    ' as reachable.
                    Dim topicRank As Dictionary(Of String, Tuple(Of Integer, Integer, Integer)) = GetDictTopicRank(thak, area, dictOk)
                    If dictOk Then result.DictApiOk = True

                    Dim cands As New List(Of AreaCand)
                    Dim rowIdx As Integer = -1
                    For Each os As AutoRowState In rows
                        rowIdx += 1
                        ' Rows are skipped when they have no date, have a vague topic, already
                        ' hold this area, or have all three slots taken.
                        If Not os.hasDate Then Continue For
                        If IsVagueTopic(os.주제) Then Continue For
                        If SlotHasArea(os, areaStrip) Then Continue For
                        If Not String.IsNullOrEmpty(os.RelatedArea1) AndAlso Not String.IsNullOrEmpty(os.RelatedArea2) AndAlso Not String.IsNullOrEmpty(os.RelatedArea3) Then Continue For

                        ' Area names are searched, full and core, in the row's base text and in
                        ' its competency text, with the guard vocabulary passed to
                        ' HasStandaloneHit.
                        Dim hitBaseFull As Boolean = HasStandaloneHit(os.baseNS, os.baseText, os.baseMap, areaNS, vocab)
                        Dim hitBaseCore As Boolean = useCore AndAlso HasStandaloneHit(os.baseNS, os.baseText, os.baseMap, coreNS, vocab)
                        Dim hitHaekFull As Boolean = HasStandaloneHit(os.CompetencyNoSpace, os.Competency, os.haekMap, areaNS, vocab)
                        Dim hitHaekCore As Boolean = useCore AndAlso HasStandaloneHit(os.CompetencyNoSpace, os.Competency, os.haekMap, coreNS, vocab)
                        Dim inBase As Boolean = hitBaseFull OrElse hitBaseCore
                        Dim inHaek As Boolean = hitHaekFull OrElse hitHaekCore
                        Dim inDict As Boolean = False
                        Dim dictRank As Integer = 99
                        Dim topicTrim As String = If(os.주제, "").Trim()
                        ' dictRank is the area's position in the topic's dictionary list. An area
                        ' absent from that list gives -1, which leaves inDict False.
                        If topicTrim <> "" AndAlso dictMap.ContainsKey(topicTrim) Then
                            dictRank = dictMap(topicTrim).IndexOf(area)
                            inDict = dictRank >= 0
                        End If

                        Dim inDictTopic As Boolean = False
                        Dim topicRankNo As Integer = 99
                        Dim schools As Integer = 0
                        Dim holders As Integer = 0
                        ' The per-area topic ranking is checked only as a last resort. A row with
                        ' no text hit, no dictMap hit and no ranking entry is dropped.
                        If Not inBase AndAlso Not inHaek AndAlso Not inDict Then
                            If topicRank IsNot Nothing AndAlso topicRank.Count > 0 Then
                                Dim topicKey As String = DictTopicKey(os.주제)
                                Dim rank As Tuple(Of Integer, Integer, Integer) = Nothing
                                If topicKey.Length >= 2 AndAlso topicRank.TryGetValue(topicKey, rank) Then
                                    inDictTopic = True
                                    topicRankNo = rank.Item1
                                    schools = rank.Item2
                                    holders = rank.Item3
                                End If
                            End If
                            If Not inDictTopic Then Continue For
                        End If

                        ' Scoring example: a full base hit plus a core base hit gives 160. An
                        ' inDict rank of 2 adds 50 - 2*8 = 34, and ranks of 5 or more add 10. A
                        ' ranking entry of rank 1 adds 45 - 7 = 38. With 4 schools out of 10
                        ' holders it adds (6*4)\10 = 2 more. With fewer than 3 holders there is no
                        ' bonus, and the bonus never exceeds 6.
                        Dim score As Integer = 0
                        If hitBaseFull Then score += 100
                        If hitBaseCore Then score += 60
                        If hitHaekFull Then score += 100
                        If hitHaekCore Then score += 60
                        If inDict Then score += 50 - Math.Min(dictRank, 5) * 8
                        If inDictTopic Then
                            score += 45 - Math.Min(topicRankNo, 5) * 7
                            If Not (holders < 3) Then score += Math.Min(6, 6 * schools \ holders)
                        End If

                        cands.Add(New AreaCand With {.State = os, .idx = rowIdx, .score = score, .hitBaseFull = hitBaseFull, .hitBaseCore = hitBaseCore, .hitHaekFull = hitHaekFull, .hitHaekCore = hitHaekCore, .inBase = inBase, .inHaek = inHaek, .inDict = inDict, .inDictTopic = inDictTopic, .dictSchools = schools, .dictHolders = holders})
                    Next

                    ' 점수 높은 순, 같으면 원래 순서
                    cands.Sort(Function(x, y) If(y.score <> x.score, y.score.CompareTo(x.score), x.idx.CompareTo(y.idx)))

                    For Each cand As AreaCand In cands
                        ' Stops once need is reached. With an unlimited need, every candidate is
                        ' taken.
                        If Not (added < need) Then Exit For
                        Dim target As AutoRowState = cand.State
                        If SlotHasArea(target, areaStrip) Then Continue For

                        ' The area goes into the first empty slot, and the row is flagged changed
                        ' for the curriculum sync at the end.
                        If String.IsNullOrEmpty(target.RelatedArea1) Then
                            target.RelatedArea1 = area
                        ElseIf String.IsNullOrEmpty(target.RelatedArea2) Then
                            target.RelatedArea2 = area
                        ElseIf String.IsNullOrEmpty(target.RelatedArea3) Then
                            target.RelatedArea3 = area
                        Else
                            Continue For
                        End If
                        target.changed = True
                        added += 1

                        ' Per-area tallies by row source. Sources not listed here are counted in
                        ' added but in none of these three tallies.
                        Dim basis As String
                        Select Case target.출처
                            Case "기", "교육과정"
                                subjectCount += 1
                            Case "학년행사"
                                hangsaCount += 1
                            Case "고정"
                                gojeongCount += 1
                        End Select

                        ' achievementOnly counts rows that matched only in competency text. The
                        ' dict-only counters cover rows chosen solely on dictionary evidence.
                        If cand.inHaek AndAlso Not cand.inBase Then achievementOnly += 1
                        If (cand.inDict OrElse cand.inDictTopic) AndAlso Not cand.inBase AndAlso Not cand.inHaek Then
                            result.DictOnly += 1
                            dictOnlyCount += 1
                        End If

                        ' Only rows outside the curriculum are queued here for
                        ' ApplyAreaToRowsUnified.
                        If target.출처 <> "기" AndAlso target.출처 <> "교육과정" Then
                            If Not rowsToApply.ContainsKey(area) Then rowsToApply(area) = New List(Of Tuple(Of String, Integer))
                            rowsToApply(area).Add(Tuple.Create(target.출처, target.id))
                        End If

                        ' The basis label reports the strongest evidence in a fixed order, from
                        ' direct base match down to the per-area ranking. For the ranking, 4
                        ' schools out of 10 holders gives "전국사전 40%".
                        If cand.hitBaseFull Then
                            basis = "직접 매칭"
                        ElseIf cand.hitBaseCore Then
                            basis = "핵심어"
                        ElseIf cand.hitHaekFull Then
                            basis = "성취기준"
                        ElseIf cand.hitHaekCore Then
                            basis = "성취기준·핵심어"
                        ElseIf cand.inDict Then
                            basis = "전국사전"
                        ElseIf cand.inDictTopic Then
                            Dim acc As Integer = 0
                            If cand.dictHolders > 0 Then acc = CInt(cand.dictSchools * 100.0 / cand.dictHolders)
                            basis = If(acc > 0, "전국사전 " & CStr(acc) & "%", "전국사전")
                        Else
                            basis = ""
                        End If

                        result.Pending.Add(MakePendingItem(area, target, basis))
                        ' At most 20 examples are kept across all areas, and each topic is cut to
                        ' 18 characters.
                        If result.Examples.Count < 20 Then
                            Dim basisTag As String = If(basis <> "" AndAlso basis <> "직접 매칭", " [" & basis & "]", "")
                            result.Examples.Add(area & " ← " & target.출처 & "/" & target.교과명 & "/" & target.단원 & "/차시" & target.차시 & "/" & Left(target.주제, 18) & basisTag)
                        End If
                    Next

                    ' Per-area breakdowns are written only for areas that gained at least one row,
                    ' so ByArea.Count equals the number of areas actually changed.
                    If added > 0 Then
                        result.ByArea(area) = added
                        result.ByAreaSubject(area) = subjectCount
                        result.ByAreaHangsa(area) = hangsaCount
                        result.ByAreaGojeong(area) = gojeongCount
                        result.ByAreaAchievementOnly(area) = achievementOnly
                        result.ByAreaDictOnly(area) = dictOnlyCount
                        totalAdded += added
                    End If

                    ' A shortfall is recorded only for areas with a real quota. The note gives the
                    ' missing count and explains it from the candidate count: no candidates, or
                    ' all candidates used.
                    If quota > 0 AndAlso need <> Integer.MaxValue AndAlso added < need Then
                        shortage(area) = need - added
                        Dim shortReason As String
                        If cands.Count = 0 Then
                            shortReason = "어울리는 차시 없음"
                        ElseIf cands.Count > added Then
                            shortReason = "후보 " & CStr(cands.Count) & "건이 있었으나 빈 슬롯·중복 한계"
                        Else
                            shortReason = "어울리는 차시 " & CStr(cands.Count) & "건뿐"
                        End If
                        result.ShortageNotes.Add(area & " " & CStr(need - added) & " 부족 — " & shortReason)
                    End If
                End If
            Next

            ' 미리보기에서 부족분이 남으면 완화 제안(유사주제 → AI → 창체)
            If dryRun AndAlso shortage.Count > 0 Then
                Dim relaxed As Integer = 0
                ' A row can take another area while any of its three slots is empty.
                Dim hasFreeSlot As StateFunc(Of AutoRowState, Boolean) = Function(stX As AutoRowState) String.IsNullOrEmpty(stX.RelatedArea1) OrElse String.IsNullOrEmpty(stX.RelatedArea2) OrElse String.IsNullOrEmpty(stX.RelatedArea3)
                ' A relaxed suggestion takes the first empty slot, as in the main pass above; the
                ' callers check hasFreeSlot first.
                Dim addPending As StateNameBasisAction(Of AutoRowState, String, String) =
                    Sub(st As AutoRowState, pendArea As String, pendBasis As String)
                        If String.IsNullOrEmpty(st.RelatedArea1) Then
                            st.RelatedArea1 = pendArea
                        ElseIf String.IsNullOrEmpty(st.RelatedArea2) Then
                            st.RelatedArea2 = pendArea
                        Else
                            st.RelatedArea3 = pendArea
                        End If
                        st.changed = True
                        result.Pending.Add(MakePendingItem(pendArea, st, pendBasis))
                    End Sub
                Dim mock As Boolean

                ' First stage: for each short area, dated, non-vague rows with a free slot are
                ' paired with ranking topics by substring containment in either direction. Both
                ' keys must have at least 3 characters, so "abc" matches a dictionary key "abcd".
                For Each shortArea As String In shortage.Keys.ToList()
                    Dim remain As Integer = shortage(shortArea)
                    Dim shortKey As String = StripBuho(shortArea).Trim()
                    Dim rankOk As Boolean = False
                    Dim rankMap As Dictionary(Of String, Tuple(Of Integer, Integer, Integer)) = GetDictTopicRank(thak, shortArea, rankOk)
                    If remain > 0 AndAlso rankMap IsNot Nothing AndAlso rankMap.Count > 0 Then
                        For Each cmd As AutoRowState In rows
                            If Not (remain > 0) Then Exit For
                            If Not cmd.hasDate OrElse IsVagueTopic(cmd.주제) Then Continue For
                            If SlotHasArea(cmd, shortKey) OrElse Not hasFreeSlot(cmd) Then Continue For
                            Dim cmdKey As String = DictTopicKey(cmd.주제)
                            If cmdKey.Length < 3 Then Continue For
                            Dim similar As Boolean = False
                            For Each dictKey As String In rankMap.Keys
                                If dictKey.Length >= 3 AndAlso (dictKey.Contains(cmdKey) OrElse cmdKey.Contains(dictKey)) Then
                                    similar = True
                                    Exit For
                                End If
                            Next
                            If Not similar Then Continue For
                            addPending(cmd, shortArea, "완화·유사주제")
                            remain -= 1
                            relaxed += 1
                        Next
                    End If
                    ' Writes back what remains, so the AI stage and the 창체 stage only see the
                    ' areas still short.
                    shortage(shortArea) = remain
                Next

                ' Setting this environment variable to "1" enables the AI stage without
                ' registration or server use. Otherwise it needs both.
                mock = Environment.GetEnvironmentVariable("EASYEDU_DRAFT_MOCK") = "1"
                If shortage.Values.Any(Function(v) v > 0) AndAlso (mock OrElse AppSettings.IsRegistered() AndAlso EduApiClient.UseServerApi()) Then
                    Try
                        ' Sends at most 250 eligible rows, taken in row order. Their indexes into
                        ' rows go to the server so each hit can be mapped back.
                        Dim candIdx As New List(Of Integer)
                        For ci As Integer = 0 To rows.Count - 1
                            Dim candRow As AutoRowState = rows(ci)
                            If Not candRow.hasDate OrElse IsVagueTopic(candRow.주제) Then Continue For
                            If Not hasFreeSlot(candRow) Then Continue For
                            candIdx.Add(ci)
                            If Not (candIdx.Count < 250) Then Exit For
                        Next
                        If candIdx.Count > 0 Then
                            progress("AI가 교육활동 의미를 해석하고 있습니다… (후보 " & CStr(candIdx.Count) & "차시)", 0, 0)
                            ' Each short area is sent with its remaining count, and the middle
                            ' tuple field left empty.
                            Dim needList As List(Of Tuple(Of String, String, Integer)) = shortage.Where(Function(kv) kv.Value > 0).Select(Function(kv) Tuple.Create(kv.Key, "", kv.Value)).ToList()
                            Dim rowList As List(Of Tuple(Of Integer, String, String, String, String)) = candIdx.Select(Function(ci) Tuple.Create(ci, rows(ci).교과명, rows(ci).단원, rows(ci).주제, rows(ci).Competency)).ToList()
                            Dim aiHits As List(Of Tuple(Of Integer, String, Integer, String)) = EduApiClient.KanAiMatch(thak, needList, rowList)
                            If aiHits IsNot Nothing Then
                                ' Each AI hit is checked again before use: the area must still be
                                ' short, the index must be inside rows, and the row must still be
                                ' eligible. Decrementing shortage keeps an area from getting more
                                ' than it lacks, even if the server returns extra hits.
                                For Each hit As Tuple(Of Integer, String, Integer, String) In aiHits
                                    Dim hitArea As String = hit.Item2
                                    If Not shortage.ContainsKey(hitArea) OrElse Not (shortage(hitArea) > 0) Then Continue For
                                    If hit.Item1 < 0 OrElse Not (hit.Item1 < rows.Count) Then Continue For
                                    Dim hitRow As AutoRowState = rows(hit.Item1)
                                    Dim hitKey As String = StripBuho(hitArea).Trim()
                                    If Not hitRow.hasDate OrElse IsVagueTopic(hitRow.주제) Then Continue For
                                    If SlotHasArea(hitRow, hitKey) OrElse Not hasFreeSlot(hitRow) Then Continue For
                                    Dim aiReason As String = If(hit.Item4, "").Trim()
                                    addPending(hitRow, hitArea, If(aiReason = "", "AI 의미", "AI 의미 — " & aiReason))
                                    shortage(hitArea) -= 1
                                    relaxed += 1
                                Next
                            End If
                        End If
                    Catch aiEx As Exception
                    End Try
                End If

                ' Last stage: remaining shortfalls go to rows whose subject code is "자", then "동",
                ' in row order. Whatever still remains gets a note suggesting the base hours be
                ' adjusted.
                For Each restArea As String In shortage.Keys.ToList()
                    Dim rest As Integer = shortage(restArea)
                    Dim restKey As String = StripBuho(restArea).Trim()
                    For Each code As String In New String() {"자", "동"}
                        If Not (rest > 0) Then Exit For
                        For Each codeRow As AutoRowState In rows
                            If Not (rest > 0) Then Exit For
                            If codeRow.교과코드 <> code Then Continue For
                            If Not codeRow.hasDate OrElse IsVagueTopic(codeRow.주제) Then Continue For
                            If SlotHasArea(codeRow, restKey) OrElse Not hasFreeSlot(codeRow) Then Continue For
                            addPending(codeRow, restArea, "완화·창체")
                            rest -= 1
                            relaxed += 1
                        Next
                    Next
                    If rest > 0 Then result.ShortageNotes.Add("· " & restArea & " — 완화로도 " & CStr(rest) & " 남음. 기준 시수가 학교 실정보다 클 수 있어요(기준 시수 칸을 조정해 보세요).")
                Next

                ' Relaxed suggestions are counted in totalAdded. This keeps the preview from
                ' reporting that nothing was found when only relaxation produced results.
                result.RelaxedCount = relaxed
                totalAdded += relaxed
                If relaxed > 0 Then progress("완화 제안 " & CStr(relaxed) & "건 — 미리보기에서 확인 후 켠 것만 적용됩니다", 0, 0)
            End If

            ' Removal-only outcome. In a real run, the over-quota removals are saved at once. In a
            ' preview, they are reported as what could be removed.
            If totalAdded = 0 AndAlso result.Removed.Count > 0 Then
                If Not dryRun Then
                    progress("목표 초과분을 정리하고 있습니다… (" & CStr(result.Removed.Count) & "건)", 0, 0)
                    ApplyPending(thak, 연도, result.Removed)
                    result.Message = "자동 조정 완료: 제거 " & CStr(result.Removed.Count) & "건"
                    Return result
                Else
                    progress("목표 초과분 정리 — " & CStr(result.Removed.Count) & "건 제거 예정", 0, 0)
                    result.Message = "추가할 차시는 없고, 목표를 넘긴 배정 " & CStr(result.Removed.Count) & "건을 뺄 수 있습니다."
                    Return result
                End If
            End If

            ' When nothing was added, the message is chosen by whether the server API is in use
            ' and whether the dictionary answered, and undated rows are mentioned if there were
            ' any.
            If totalAdded = 0 Then
                Dim dictNote As String
                If Not EduApiClient.UseServerApi() OrElse Not result.DictApiOk Then
                    dictNote = "전국사전에도 연결하지 못했습니다 (인터넷 연결 확인)."
                Else
                    dictNote = "전국사전에서도 내 차시와 일치하는 학습주제를 찾지 못했습니다."
                End If
                Dim noDateNote As String = ""
                If noDate > 0 Then noDateNote = vbCrLf & "· 연간시간표에 배치되지 않은 차시 " & CStr(noDate) & "건은 제외했습니다 (배정해도 실제 수업이 없어 시수만 채워집니다)."
                result.Message = "학습주제/단원명/성취기준에 영역명이 포함된(그리고 목표 시수 여유가 있는) 차시/행사가 없고," & vbCrLf & dictNote & noDateNote & vbCrLf & vbCrLf & "[수동 추가]로 직접 고르거나 [다른학교 샘플]에서 다른 학교의 배정을 참고해 보세요."
                Return result
            End If

            result.TotalMapped = totalAdded
            result.AreaCount = result.ByArea.Count
            progress("근거 순으로 후보 선정 — 추가 " & CStr(totalAdded) & "건 (" & CStr(result.ByArea.Count) & "개 영역)" & If(result.Removed.Count > 0, " · 제거 " & CStr(result.Removed.Count) & "건", ""), 0, 0)

            ' The preview returns here. Rows and Pending reflect the proposed changes, but nothing
            ' has been written.
            If dryRun Then
                result.Message = "미리보기: " & CStr(totalAdded) & "건 배정 예정 (" & CStr(result.ByArea.Count) & "개 영역)"
                Return result
            End If

            progress("배정 내용을 저장하고 있습니다…", 0, 0)
            ' Saves non-curriculum rows area by area, in the sorted area order.
            For Each applyArea As String In areas
                If rowsToApply.ContainsKey(applyArea) AndAlso rowsToApply(applyArea).Count > 0 Then ApplyAreaToRowsUnified(rowsToApply(applyArea), applyArea)
            Next

            ' 교과 행(기/교육과정)은 교육과정 쪽에도 반영
            Dim edits As New List(Of CurriculumSeedBuilder.Curri2AreaEdit)
            ' Every changed curriculum row with a subject code is sent with all three of its
            ' current slot values, so the curriculum side receives the full slot state.
            For Each changedRow As AutoRowState In rows
                If Not changedRow.changed Then Continue For
                If changedRow.출처 <> "기" AndAlso changedRow.출처 <> "교육과정" Then Continue For
                If String.IsNullOrEmpty(changedRow.교과코드) Then Continue For
                edits.Add(New CurriculumSeedBuilder.Curri2AreaEdit With {.학년 = thak, .학기 = changedRow.학기, .교과코드 = changedRow.교과코드, .교과명 = changedRow.교과명, .물리행 = changedRow.id, .관1 = changedRow.RelatedArea1, .관2 = changedRow.RelatedArea2, .관3 = changedRow.RelatedArea3})
            Next
            If edits.Count > 0 Then CurriculumSeedBuilder.SyncRelatedAreasToCurri2(연도, edits)

            ' Removals are applied last, after the additions have been saved.
            If result.Removed.Count > 0 Then
                progress("목표 초과분을 정리하고 있습니다… (" & CStr(result.Removed.Count) & "건)", 0, 0)
                ApplyPending(thak, 연도, result.Removed)
            End If

            result.Message = "자동 조정 완료: 추가 " & CStr(totalAdded) & "건 (" & CStr(result.ByArea.Count) & "개 영역)" & If(result.Removed.Count > 0, " · 제거 " & CStr(result.Removed.Count) & "건", "")
            Return result
        End Function

    End Module
End Namespace
