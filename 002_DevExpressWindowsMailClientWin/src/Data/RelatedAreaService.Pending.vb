' Keeps pending related-area edits on lesson rows consistent across in-memory items, the database
' and a cached lesson table, and finds and replaces related-area tags that are missing from the
' master list. Rows whose 출처 is "기" or "교육과정" are written as Curri2AreaEdit through
' SyncRelatedAreasToCurri2; other sources go to UpdateMappingsUnified as (source, id, slot1,
' slot2, slot3) tuples. Lookups join semester, subject code, id and sometimes source with "|" and
' compare them ordinally. Shared state is _chasiCache, _chasiCacheKey, _dateMap and _dateMapKey
' under _chasiLock, plus the _suppressInvalidate and _backupDoneThisSession flags. ApplyUnsetFix
' runs its steps in a fixed order: backup, master registration, replacement, then a fresh
' CollectUnsetTags count.
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Modules.CurriculumSeedBuilder
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Data
    Partial Public Module RelatedAreaService

        ' 날짜 배정 결과를 items 리스트에 즉시 반영 (교과 "기"/"교육과정" 소스 전용)
        ' 메모리 내 항목 중 날짜가 비어 있는 것만 채운다 → UI에 바로 반영
        Public Sub FillPendingDates(thak As Integer, ban As Integer,
                             연도 As String, baSplit As Boolean,
                             items As IEnumerable(Of PendingItem))
            ' Nothing is assigned until the second loop, so an exception anywhere in the first
            ' loop, including from the mapper or the row query, leaves every item unchanged.
            Try
                If items Is Nothing Then Return
                ' Built once per call, so every semester and subject pair looks its dates up
                ' through the same mapper.
                Dim mapper As New SubjectDateMapper(thak, ban, 연도, baSplit)

                ' 과목별 날짜 목록/행별 날짜/과목별 인덱스 집계
                Dim subjectToDates As New Dictionary(Of String, List(Of String))(StringComparer.Ordinal)
                Dim pairToFirstDate As New Dictionary(Of String, String)(StringComparer.Ordinal)
                ' Counts the rows seen so far for each "학기|교과코드" pair, so the Nth row of a pair
                ' gets the Nth date in that pair's list.
                Dim pairToIndex As New Dictionary(Of String, Integer)(StringComparer.Ordinal)

                ' Dates are given out by the position of each row within its pair, so the order of
                ' the returned rows decides which row gets which date. Example: three rows for
                ' pair "1|X" with dates [d1, d2] get d1, d2 and no date.
                For Each crRow As DataRow In GetCurri2ChasiRows(thak, "전체", "", 연도).Rows
                    Dim 학기 As String = crRow("학기").ToString()
                    Dim 교과코드 As String = crRow("교과코드").ToString()
                    Dim semCode As String = 학기 & "|" & 교과코드
                    Dim idx As Integer = 0
                    ' A pair seen for the first time leaves idx at 0. Storing idx + 1 moves the
                    ' next row of that pair to the next date.
                    pairToIndex.TryGetValue(semCode, idx)
                    pairToIndex(semCode) = idx + 1

                    Dim dates As List(Of String) = Nothing
                    ' Each pair's date list is fetched only once. A DatesFor failure caches an
                    ' empty list, so every row of that pair stays without a date and the call is
                    ' not repeated.
                    If Not subjectToDates.TryGetValue(semCode, dates) Then
                        Try
                            dates = mapper.DatesFor(학기, 교과코드)
                        Catch
                            dates = New List(Of String)()
                        End Try
                        subjectToDates(semCode) = dates
                    End If
                    ' Rows past the end of their pair's list get no entry, and their items stay
                    ' blank.
                    If dates IsNot Nothing AndAlso idx < dates.Count Then
                        pairToFirstDate(semCode & "|" & crRow("id").ToString()) = dates(idx)
                    End If
                Next

                For Each it As PendingItem In items
                    ' Only blank dates are filled, and existing dates are never overwritten. A
                    ' Nothing date compares equal to "" in VB and is treated as blank.
                    If it Is Nothing OrElse it.날짜 <> "" Then Continue For
                    If it.출처 <> "기" AndAlso it.출처 <> "교육과정" Then Continue For
                    Dim key As String = it.학기 & "|" & it.교과코드 & "|" & CStr(it.id)
                    Dim d As String = ""
                    If pairToFirstDate.TryGetValue(key, d) Then it.날짜 = d
                Next
            Catch
                ' 날짜 배정 실패는 조용히 무시 (기존 흐름 보존)
            End Try
        End Sub


        ''' <summary>
        ''' 대기 중인 관련영역 변경을 저장한다.
        ''' 교과("기"/"교육과정") 행은 Curri2로, 나머지는 통합 매핑으로 반영하고 캐시를 갱신.
        ''' </summary>
        Public Function ApplyPending(thak As Integer, 연도 As String, items As List(Of PendingItem)) As Integer
            ' The return value is the number of edits sent to storage, not the number of rows
            ' changed.
            If items Is Nothing OrElse items.Count = 0 Then Return 0

            Dim swTotal As Stopwatch = Stopwatch.StartNew()
            Dim backupMs As Long = 0L
            Dim curriMs As Long = 0L
            Dim eventMs As Long = 0L
            ' An empty year falls back to AppSettings.gYear before it is passed to the Curri2
            ' sync.
            If 연도 = "" Then 연도 = AppSettings.gYear

            ' 제거 동작이 있으면 세션당 1회 백업
            If items.Exists(Function(x) x IsNot Nothing AndAlso x.동작 = "제거") Then
                ' The flag is set only when BackupDatabase returns normally. A failed backup is
                ' swallowed, the save continues, and the backup is tried again on the next call
                ' that includes a removal.
                If Not _backupDoneThisSession Then
                    Dim swBackup As Stopwatch = Stopwatch.StartNew()
                    Try
                        EasyEduDb.BackupDatabase()
                        _backupDoneThisSession = True
                    Catch
                    End Try
                    backupMs = swBackup.ElapsedMilliseconds
                End If
            End If

            ' Edits are split by destination so that each store gets a single batched call further
            ' down.
            Dim curriEdits As New List(Of CurriculumSeedBuilder.Curri2AreaEdit)()
            Dim otherEdits As New List(Of Tuple(Of String, Integer, String, String, String))()
            For Each it As PendingItem In items
                ' By default the item's own three slot values are sent unchanged, and only a
                ' removal modifies them.
                Dim n1 As String = it.RelatedArea1
                Dim n2 As String = it.RelatedArea2
                Dim n3 As String = it.RelatedArea3
                If it.동작 = "제거" Then
                    ' For a removal, any slot that matches the removed area after StripBuho and
                    ' Trim is blanked and the others are kept. Example: removing "A" from slots
                    ' "A","B","" sends "","B","".
                    Dim target As String = StripBuho(If(it.영역, "")).Trim()
                    If StripBuho(If(n1, "")).Trim() = target Then n1 = ""
                    If StripBuho(If(n2, "")).Trim() = target Then n2 = ""
                    If StripBuho(If(n3, "")).Trim() = target Then n3 = ""
                End If
                If it.출처 = "기" OrElse it.출처 = "교육과정" Then
                    ' Curriculum items with no subject code are dropped here and are not counted
                    ' in the return value.
                    If String.IsNullOrEmpty(it.교과코드) Then Continue For
                    curriEdits.Add(New CurriculumSeedBuilder.Curri2AreaEdit() With {
                        .학년 = thak,
                        .학기 = it.학기,
                        .교과코드 = it.교과코드,
                        .교과명 = it.교과명,
                        .물리행 = it.id,
                        .관1 = n1,
                        .관2 = n2,
                        .관3 = n3
                    })
                Else
                    ' The tuple order (source, id, slot1, slot2, slot3) is the same shape that
                    ' ReplaceUnsetTags passes to UpdateMappingsUnified.
                    otherEdits.Add(Tuple.Create(it.출처, it.id, n1, n2, n3))
                End If
            Next

            ' The flag stays raised while both writes run. Finally clears it even if one of them
            ' throws, and in that case the exception propagates and the cache patch below is
            ' skipped.
            _suppressInvalidate = True
            Try
                If curriEdits.Count > 0 Then
                    Dim swCurri As Stopwatch = Stopwatch.StartNew()
                    SyncRelatedAreasToCurri2(연도, curriEdits)
                    curriMs = swCurri.ElapsedMilliseconds
                End If
                If otherEdits.Count > 0 Then
                    Dim swOther As Stopwatch = Stopwatch.StartNew()
                    UpdateMappingsUnified(otherEdits)
                    eventMs = swOther.ElapsedMilliseconds
                End If
            Finally
                _suppressInvalidate = False
            End Try

            Dim swCache As Stopwatch = Stopwatch.StartNew()
            ' The cache is patched in place after a successful save instead of being reloaded.
            ' PatchChasiCache drops the cache whenever it cannot patch it.
            PatchChasiCache(items)
            ' The total is read at this moment, so it includes the backup, both saves and the
            ' cache patch. Each part shows 0 when its step did not run.
            ApplyTiming = "총 " & swTotal.ElapsedMilliseconds & "ms (백업 " & backupMs & " · 교과 저장 " & curriMs & " · 행사/고정 " & eventMs & " · 캐시 갱신 " & swCache.ElapsedMilliseconds & ")"
            Return curriEdits.Count + otherEdits.Count
        End Function


        ' 저장된 변경을 차시 캐시에 직접 반영한다. 반영할 수 없으면 캐시를 비운다.
        Private Sub PatchChasiCache(items As List(Of PendingItem))
            ' The cache table and the date map are cleared together under one lock so they never
            ' disagree about being loaded.
            SyncLock _chasiLock
                If _chasiCache Is Nothing Then Return

                ' Any removal in the batch discards the whole cache and date map rather than
                ' patching them, so the next reader reloads from storage.
                If items.Exists(Function(x) x IsNot Nothing AndAlso x.동작 = "제거") Then
                    _chasiCache = Nothing
                    _chasiCacheKey = ""
                    _dateMap = Nothing
                    _dateMapKey = ""
                    Return
                End If

                Try
                    Dim rowIndex As New Dictionary(Of String, DataRow)(StringComparer.Ordinal)
                    For Each r As DataRow In _chasiCache.Rows
                        Dim code As String = If(_chasiCache.Columns.Contains("교과코드"), r("교과코드").ToString(), "")
                        rowIndex(r("출처").ToString() & "|" & code & "|" & r("id").ToString() & "|" & r("학기").ToString()) = r
                    Next

                    For Each it As PendingItem In items
                        If it Is Nothing Then Continue For
                        Dim row As DataRow = Nothing
                        ' A single item with no matching cached row discards the whole cache,
                        ' including rows already patched for earlier items in this loop.
                        If Not rowIndex.TryGetValue(it.출처 & "|" & it.교과코드 & "|" & CStr(it.id) & "|" & it.학기, row) Then
                            _chasiCache = Nothing
                            _chasiCacheKey = ""
                            _dateMap = Nothing
                            _dateMapKey = ""
                            Return
                        End If
                        If it.동작 = "제거" Then
                            Dim target As String = StripBuho(If(it.영역, "")).Trim()
                            For Each col As String In New String() {"관련영역1", "관련영역2", "관련영역3"}
                                If StripBuho(row(col).ToString().Trim()) = target Then row(col) = ""
                            Next
                        Else
                            ' The item's values replace all three slots outright, and Nothing
                            ' becomes "".
                            row("관련영역1") = If(it.RelatedArea1, "")
                            row("관련영역2") = If(it.RelatedArea2, "")
                            row("관련영역3") = If(it.RelatedArea3, "")
                        End If
                    Next
                Catch
                    ' Any failure while indexing or patching also discards the cache instead of
                    ' leaving it partly updated.
                    _chasiCache = Nothing
                    _chasiCacheKey = ""
                    _dateMap = Nothing
                    _dateMapKey = ""
                End Try
            End SyncLock
        End Sub


        ' ============================================================
        ' 미설정 태그 진단 + 대량 치환
        '
        ' 관련영역1/2/3 슬롯 중 마스터에 없는 태그를 찾아 대량으로 치환한다.
        '
        ' 사용 패턴 (2-step):
        '   1) CollectUnsetTags(thak, 연도) → 진단
        '      - 마스터에 없는 태그 수집
        '      - 차시 데이터에서 사용 빈도 계산
        '   2) ReplaceUnsetTags(thak, 연도, mapping) → 실행
        '      - 전체 슬롯에서 매칭되는 태그를 일괄 치환
        ' ============================================================

        ''' <summary>
        ''' 미설정 태그 + 사용 빈도 (사용 빈도 내림차순)
        ''' </summary>
        Public Function CollectUnsetTags(thak As Integer, 연도 As String) As List(Of UnsetTagInfo)
            ' Master names are compared after StripBuho and Trim, so a slot that differs from a
            ' master name only in those respects counts as known.
            Dim knownTags As New HashSet(Of String)(StringComparer.Ordinal)
            For Each mr As DataRow In GetMasterList(thak).Rows
                Dim mn As String = StripBuho(mr("영역명").ToString()).Trim()
                If mn <> "" Then knownTags.Add(mn)
            Next

            Dim unsetTags As New Dictionary(Of String, UnsetTagInfo)(StringComparer.Ordinal)
            ' Each non-empty slot whose stripped name is not in the master list adds 1 to that
            ' tag's Count. OrigVariants keeps each distinct raw spelling once. Example: slots "X"
            ' and " X" give one tag "X" with Count 2 and two variants.
            Dim addRows = Sub(dt As DataTable)
                              If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return
                              For Each r As DataRow In dt.Rows
                                  For Each col As String In New String() {"관련영역1", "관련영역2", "관련영역3"}
                                      Dim rawName As String = r(col).ToString()
                                      If String.IsNullOrEmpty(rawName) Then Continue For
                                      Dim tagKey As String = StripBuho(rawName).Trim()
                                      If tagKey = "" OrElse knownTags.Contains(tagKey) Then Continue For
                                      Dim info As UnsetTagInfo = Nothing
                                      If Not unsetTags.TryGetValue(tagKey, info) Then
                                          info = New UnsetTagInfo() With {
                                              .Tag = tagKey,
                                              .OrigVariants = New List(Of String)()
                                          }
                                          unsetTags(tagKey) = info
                                      End If
                                      info.Count += 1
                                      If Not info.OrigVariants.Contains(rawName) Then
                                          info.OrigVariants.Add(rawName)
                                      End If
                                  Next
                              Next
                          End Sub

            ' Counts add up across both row sets.
            addRows(GetCurri2ChasiRows(thak, "전체", "", 연도))
            addRows(GetAllCurriculumUnified(thak, "전체", "", 연도))

            Dim result As New List(Of UnsetTagInfo)(unsetTags.Values)
            ' Sorts by Count in descending order. List.Sort is not stable, so tags with equal
            ' counts have no guaranteed order.
            result.Sort(Function(a, b) b.Count.CompareTo(a.Count))
            Return result
        End Function


        ''' <summary>
        ''' 미설정 태그 정리 실행: 백업 → 새 영역 등록 → 태그 치환 → 결과 집계.
        ''' 결과 요약 문자열을 돌려준다.
        ''' </summary>
        Public Function ApplyUnsetFix(thak As Integer, 연도 As String,
                                      replaceMap As Dictionary(Of String, String),
                                      newTags As List(Of String),
                                      localOnlyWeb As Boolean,
                                      Optional progress As Action(Of String) = Nothing) As String
            ' Progress messages are dropped when no callback is given.
            Dim report = Sub(msg As String)
                             If progress IsNot Nothing Then progress(msg)
                         End Sub

            Dim backupPath As String = ""
            ' A failed backup is swallowed and leaves backupPath empty, which removes the backup
            ' note from the summary.
            Try
                backupPath = EasyEduDb.BackupDatabase()
            Catch
            End Try

            Dim webMsg As String = ""
            Dim addedCount As Integer = 0
            If newTags IsNot Nothing AndAlso newTags.Count > 0 Then
                report("계획에 새 영역을 등록하고 있습니다…")
                ' Registering new tags before the recount means that tags just added to the master
                ' list no longer count as remaining unset.
                addedCount = AddMasterAreas(thak, newTags, localOnlyWeb, webMsg)
            End If

            report("태그를 치환하고 있습니다…")
            ' A Nothing map becomes an empty dictionary, and ReplaceUnsetTags then returns all
            ' zeros without writing anything.
            Dim replaced As ReplaceTagsResult = ReplaceUnsetTags(thak, 연도, If(replaceMap, New Dictionary(Of String, String)()))

            report("정리 결과를 집계하고 있습니다…")
            ' Recomputed after all writes. remaining.Count is the number of distinct tags, and
            ' remainingCount is the total number of slot occurrences.
            Dim remaining As List(Of UnsetTagInfo) = CollectUnsetTags(thak, 연도)
            Dim remainingCount As Integer = 0
            For Each info As UnsetTagInfo In remaining
                remainingCount += info.Count
            Next

            ' The web message is shown only when at least one area was added, and the backup file
            ' name is shown only when a backup path came back.
            Return "이름 정리 완료" & vbCrLf & vbCrLf &
                   "  · 치환: " & replaced.SlotsReplaced & "건 (" & replaced.RowsChanged & "개 차시)" &
                   If(replaced.SlotsCleared > 0, " · 중복 정리 " & replaced.SlotsCleared & "건", "") & vbCrLf &
                   "  · 계획 신규 등록: " & addedCount & "개" &
                   If(addedCount > 0, "  [웹: " & webMsg & "]", "") & vbCrLf &
                   "  · 남은 미설정: " & remaining.Count & "개 태그 " & remainingCount & "건" & vbCrLf & vbCrLf &
                   If(backupPath <> "", "적용 전 자료는 자동 백업되었습니다." & vbCrLf & "(" & System.IO.Path.GetFileName(backupPath) & ")", "")
        End Function


        ''' <summary>
        ''' 미설정 태그에 맞는 마스터 영역 제안.
        ''' 정규화 후 완전 일치하면 그 영역, 아니면 정규화된 태그로 시작하는
        ''' 마스터가 정확히 1개일 때만 그 영역을 돌려준다.
        ''' </summary>
        Public Function SuggestMasterFor(tag As String,
                                         masterNames As IEnumerable(Of String)) As String
            ' The tag and every master name are normalized the same way (StripBuho, Trim,
            ' NormKanDictName), but a match returns the master name only stripped and trimmed.
            Dim normTag As String = NormKanDictName(StripBuho(If(tag, "")).Trim())
            If normTag = "" Then Return ""

            Dim cands As New List(Of String)()

            ' The first exact match returns at once. A prefix match needs a normalized tag of at
            ' least 2 characters. Example: tag "AB" with masters "ABC" and "ABD" gives two
            ' candidates and no suggestion, while "ABC" alone gives "ABC".
            For Each mn As String In masterNames
                Dim mbase As String = StripBuho(If(mn, "")).Trim()
                If mbase = "" Then Continue For
                Dim normM As String = NormKanDictName(mbase)
                ' 완전 일치 (whitespace 무시)
                If normM = normTag Then Return mbase
                ' 앞부분 일치 후보
                If normTag.Length >= 2 AndAlso normM.StartsWith(normTag) Then cands.Add(mbase)
            Next
            If cands.Count = 1 Then Return cands(0)

            Return ""   ' 후보 0개 or 복수 → 제안 없음
        End Function


        ''' <summary>
        ''' Runs two passes, first over Curri2 lesson rows and then over non-curriculum unified
        ''' rows. SlotsReplaced, SlotsCleared and RowsChanged add up across both passes through the
        ''' shared result object.
        ''' </summary>
        Public Function ReplaceUnsetTags(thak As Integer, 연도 As String,
                                         mapping As Dictionary(Of String, String)) As ReplaceTagsResult
            Dim replaceResult As New ReplaceTagsResult()
            ' An empty mapping returns zero counts without invalidating the cache.
            If mapping Is Nothing OrElse mapping.Count = 0 Then Return replaceResult

            ' The cache is dropped before any write so readers cannot see stale slots during or
            ' after the replacement.
            InvalidateChasiCache()

            ' 슬롯 3개를 치환하고, 치환 후 중복된 슬롯은 비운다. 바뀌었으면 True.
            Dim replaceRow = Function(parts As String()) As Boolean
                                 ' Mapping keys are looked up by the stripped, trimmed slot, but
                                 ' the replacement overwrites the raw slot text. An empty new name
                                 ' therefore blanks the slot, and it still counts as a
                                 ' replacement.
                                 Dim changed As Boolean = False
                                 For idx As Integer = 0 To parts.Length - 1
                                     Dim raw As String = parts(idx)
                                     If String.IsNullOrEmpty(raw) Then Continue For
                                     Dim newName As String = Nothing
                                     If Not mapping.TryGetValue(StripBuho(raw).Trim(), newName) Then Continue For
                                     If newName Is Nothing OrElse newName = raw Then Continue For
                                     parts(idx) = newName
                                     replaceResult.SlotsReplaced += 1
                                     changed = True
                                 Next
                                 ' Deduplication runs only on rows that had a replacement. A later
                                 ' slot that equals any earlier one after stripping is blanked.
                                 ' Example: "A","B","C" with B→A becomes "A","A","C" and then
                                 ' "A","","C", giving 1 replaced and 1 cleared.
                                 If changed Then
                                     For idx As Integer = 1 To parts.Length - 1
                                         Dim cur As String = StripBuho(If(parts(idx), "")).Trim()
                                         If cur = "" Then Continue For
                                         For prev As Integer = 0 To idx - 1
                                             If StripBuho(If(parts(prev), "")).Trim() = cur Then
                                                 parts(idx) = ""
                                                 replaceResult.SlotsCleared += 1
                                                 Exit For
                                             End If
                                         Next
                                     Next
                                 End If
                                 Return changed
                             End Function

            Dim chasiEdits As New List(Of CurriculumSeedBuilder.Curri2AreaEdit)()
            ' Each changed row becomes one edit that carries all three slots, so unchanged slots
            ' are written back as they were.
            For Each r As DataRow In GetCurri2ChasiRows(thak, "전체", "", 연도).Rows
                Dim parts As String() = {r("관련영역1").ToString(), r("관련영역2").ToString(), r("관련영역3").ToString()}
                If Not replaceRow(parts) Then Continue For
                chasiEdits.Add(New CurriculumSeedBuilder.Curri2AreaEdit() With {
                    .학년 = thak,
                    .학기 = r("학기").ToString(),
                    .교과코드 = r("교과코드").ToString(),
                    .교과명 = r("교과명").ToString(),
                    .물리행 = Convert.ToInt32(r("id")),
                    .관1 = parts(0),
                    .관2 = parts(1),
                    .관3 = parts(2)
                })
                replaceResult.RowsChanged += 1
            Next
            If chasiEdits.Count > 0 Then
                SyncRelatedAreasToCurri2(연도, chasiEdits)
            End If

            Dim collected As New List(Of Tuple(Of String, Integer, String, String, String))()
            For Each r As DataRow In GetAllCurriculumUnified(thak, "전체", "", 연도).Rows
                Dim 출처 As String = r("출처").ToString()
                ' Curriculum rows were already handled in the first pass and are skipped here so
                ' they are not rewritten through the mapping path.
                If 출처 = "기" OrElse 출처 = "교육과정" Then Continue For
                Dim rowId As Integer = 0
                ' An id that cannot be converted becomes 0 and is skipped on the next line
                ' together with negative ids.
                Try : rowId = Convert.ToInt32(r("id")) : Catch : End Try
                If rowId <= 0 Then Continue For
                Dim parts As String() = {r("관련영역1").ToString(), r("관련영역2").ToString(), r("관련영역3").ToString()}
                If Not replaceRow(parts) Then Continue For
                collected.Add(Tuple.Create(출처, rowId, parts(0), parts(1), parts(2)))
                replaceResult.RowsChanged += 1
            Next
            If collected.Count > 0 Then
                UpdateMappingsUnified(collected)
            End If

            Return replaceResult
        End Function


        ''' <summary>
        ''' 미설정 정리로 입력된 새 영역명들을 DB·웹에 등록.
        ''' 로컬 DB INSERT 후 Save관련영역ToWeb 1회 호출.
        ''' 이미 존재하는 영역명은 건너뜀 → 결과 건수 = 실제 신규 등록 건수.
        ''' </summary>
        Public Function AddMasterAreas(thak As Integer,
                                            newNames As List(Of String),
                                            localOnly As Boolean,
                                            ByRef webMsg As String) As Integer
            ' Cleared first so that early returns never leave a stale message.
            webMsg = ""
            If newNames Is Nothing OrElse newNames.Count = 0 Then Return 0

            Dim existing As New HashSet(Of String)(StringComparer.Ordinal)
            ' New sequence numbers continue from the highest 순번 that parses as a number. Values
            ' that do not parse are ignored.
            Dim maxSeq As Integer = 0
            For Each mr As DataRow In GetMasterList(thak).Rows
                existing.Add(StripBuho(mr("영역명").ToString()).Trim())
                Dim s As Integer = 0
                Integer.TryParse(mr("순번").ToString(), s)
                If s > maxSeq Then maxSeq = s
            Next

            Dim added As Integer = 0
            Try
                Using conn As SQLite.SQLiteConnection = EasyEduDb.GetConnection()
                    Using tx As SQLite.SQLiteTransaction = conn.BeginTransaction()
                        For Each nm As String In newNames
                            Dim base As String = StripBuho(If(nm, "")).Trim()
                            If base = "" OrElse existing.Contains(base) Then Continue For
                            maxSeq += 1
                            Using cmd As New SQLite.SQLiteCommand(
                                "INSERT INTO 관련영역 (학년, 순번, 부호, 영역명, 시수, 비고) " &
                                "VALUES (@h,@n,'',@d,'1',@g)", conn, tx)
                                cmd.Parameters.AddWithValue("@h", thak)
                                cmd.Parameters.AddWithValue("@n", maxSeq)
                                cmd.Parameters.AddWithValue("@d", base)
                                ' 비고 records the insert time and the cleanup label. 부호 is stored
                                ' empty and 시수 as "1".
                                cmd.Parameters.AddWithValue("@g", Date.Now.ToString("yyyy-MM-dd HH:mm") & "  (미설정 정리)")
                                cmd.ExecuteNonQuery()
                            End Using
                            existing.Add(base)
                            added += 1
                        Next
                        ' All inserts commit together. An exception before this point leaves the
                        ' Using block without a commit, so the SQLite transaction is rolled back
                        ' and 0 is returned with the error in webMsg.
                        tx.Commit()
                    End Using
                End Using
            Catch ex As Exception
                webMsg = "로컬 등록 실패: " & ex.Message
                Return 0
            End Try

            ' When nothing was inserted, the web call is skipped and webMsg stays "".
            If added = 0 Then Return 0

            ' In local-only mode the rows stay in the local database and are still counted, but
            ' the web upload is skipped.
            If localOnly Then
                webMsg = "로컬만 (웹 저장 생략 — 검증 모드)"
                Return added
            End If

            Try
                Dim webList As New List(Of Dictionary(Of String, String))()
                Dim seq As Integer = 0
                ' The web list is rebuilt from the whole re-read master list, not just the new
                ' names. Entries are renumbered from 1 and padded to two digits below 10 (3
                ' becomes "03", 12 stays "12"). Blank names are skipped and use no number.
                For Each mr As DataRow In GetMasterList(thak).Rows
                    Dim areaName As String = mr("영역명").ToString().Trim()
                    If areaName = "" Then Continue For
                    seq += 1
                    webList.Add(New Dictionary(Of String, String) From {
                        {"순번", If(seq < 10, "0" & seq, seq.ToString())},
                        {"부호", mr("부호").ToString().Trim()},
                        {"영역명", areaName},
                        {"시수", mr("시수").ToString().Trim()}
                    })
                Next
                ' A single call sends the whole list, and its return text becomes the message. A
                ' web failure keeps the local rows and still returns the local count.
                webMsg = EasyEduWebApi.Save관련영역ToWeb(thak & "학년", webList)
            Catch ex As Exception
                webMsg = "웹 저장 실패: " & ex.Message
            End Try

            Return added
        End Function


        ''' <summary>
        ''' Returns Nothing when the row has no subject, unit or competency text, has a negative id,
        ''' or has id 0 with a source other than "기" or "교육과정". Columns that are missing are read as
        ''' "".
        ''' </summary>
        Private Function BuildRowState(row As DataRow) As AutoRowState
            Dim 주제 As String = If(row.Table.Columns.Contains("학습주제"), row("학습주제").ToString(), "")
            Dim 단원 As String = If(row.Table.Columns.Contains("단원명"), row("단원명").ToString(), "")
            Dim 핵심 As String = If(row.Table.Columns.Contains("핵심역량"), row("핵심역량").ToString(), "")

            ' '핵심역량'은 '주제/단원' 텍스트와 따로 보관
            Dim baseText As String = 주제 & " " & 단원
            ' total is used only for the emptiness test. The stored texts stay in two parts:
            ' subject plus unit, and competency.
            Dim total As String = (baseText & " " & 핵심).Trim()
            If total = "" Then Return Nothing

            Dim id As Integer = 0
            ' An id that cannot be converted stays 0, so it is rejected below unless the row comes
            ' from a curriculum source.
            Try : id = Convert.ToInt32(row("id")) : Catch : End Try
            If id < 0 Then Return Nothing

            Dim 출처 As String = row("출처").ToString()
            If id = 0 AndAlso 출처 <> "기" AndAlso 출처 <> "교육과정" Then Return Nothing

            Dim baseMap As Integer() = Nothing
            Dim haekMap As Integer() = Nothing
            ' The base text and the competency text are despaced separately, so each gets its own
            ' despaced string and its own map array.
            Dim baseNS As String = DespaceWithMap(baseText, baseMap)
            Dim haekNS As String = DespaceWithMap(핵심, haekMap)

            Return New AutoRowState() With {
                .출처 = 출처,
                .id = id,
                .학기 = If(row.Table.Columns.Contains("학기"), row("학기").ToString(), ""),
                .교과코드 = If(row.Table.Columns.Contains("교과코드"), row("교과코드").ToString(), ""),
                .교과명 = If(row.Table.Columns.Contains("교과명"), row("교과명").ToString(), ""),
                .단원 = 단원,
                .차시 = If(row.Table.Columns.Contains("차시"), row("차시").ToString(), ""),
                .주제 = 주제,
                .RelatedArea1 = If(row.Table.Columns.Contains("관련영역1"), row("관련영역1").ToString(), ""),
                .RelatedArea2 = If(row.Table.Columns.Contains("관련영역2"), row("관련영역2").ToString(), ""),
                .RelatedArea3 = If(row.Table.Columns.Contains("관련영역3"), row("관련영역3").ToString(), ""),
                .날짜 = If(row.Table.Columns.Contains("날짜"), row("날짜").ToString(), ""),
                .baseText = baseText,
                .Competency = 핵심,
                .baseNS = baseNS,
                .CompetencyNoSpace = haekNS,
                .baseMap = baseMap,
                .haekMap = haekMap,
                .changed = False
            }
        End Function


        ''' <summary>
        ''' Every character that Char.IsWhiteSpace matches is removed, not only spaces. Example: "a
        ''' b\tc" becomes "abc". Nothing or an empty string gives "".
        ''' </summary>
        Private Function Despace(ByVal s As String) As String
            If String.IsNullOrEmpty(s) Then Return ""
            Dim sb As New System.Text.StringBuilder(s.Length)
            For Each c As Char In s
                If Not Char.IsWhiteSpace(c) Then sb.Append(c)
            Next
            Return sb.ToString()
        End Function

    End Module

End Namespace
