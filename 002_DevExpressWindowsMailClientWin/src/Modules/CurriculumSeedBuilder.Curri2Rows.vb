' Turns stored 교육과정2 grid JSON into flat per-lesson DataTable rows, and writes related-area edits
' back to that JSON and to the normalized 교육과정 table. Hidden FpSpread instances opened from form
' templates do the parsing and serializing. Reading runs GetCurri2ChasiRows, then
' BuildCurri2ChasiRows on a cache miss, which applies each subject's JSON to a sheet and reads
' rows back; FilterCurri2 then narrows the whole-grade table by semester and subject. Writing runs
' SyncRelatedAreasToCurri2, which loads each group's JSON into a pooled sheet, edits cells, saves
' the re-serialized JSON, then hands the same sheet to SyncRelatedAreasToNormalized. The grade
' table is rebuilt only after InvalidateCurri2Cache or when the grade/year key changes.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SQLite
Imports System.Diagnostics
Imports System.Drawing
Imports System.IO
Imports System.Linq
Imports System.Text.RegularExpressions
Imports System.Threading
Imports FarPoint.Win.Spread

Namespace Modules

    ''' <summary>
    ''' CurriculumSeedBuilder - 교육과정 데이터 수집기
    ''' </summary>
    Partial Public Module CurriculumSeedBuilder

#Region "설정"

        ''' <summary>
        ''' 형식별로 보관 중인 양식 FpSpread를 모두 해제하고 캐시를 비운다.
        ''' </summary>
        Public Sub InvalidateTemplateCache()
            ' Disposal failures are swallowed per spread so one bad instance does not stop the
            ' rest, and the dictionary is cleared regardless, so later use has to open templates
            ' again.
            SyncLock _tplLock
                For Each fp In _tplCache.Values
                    Try
                        fp.Dispose()
                    Catch
                    End Try
                Next
                _tplCache.Clear()
            End SyncLock
        End Sub

#End Region

#Region "차시 DataTable 스키마 (모드1/2 공용, 19컬럼)"

        ''' <summary>
        ''' Builds the shared empty schema that both modes fill by column name; id and 순번정렬 are
        ''' Integer and the other 17 columns are String, so writers must give those two
        ''' integer-convertible values and may use "" elsewhere.
        ''' </summary>
        Public Function NewChasiTable() As DataTable
            Dim dt As New DataTable()
            dt.Columns.Add("id", GetType(Integer))
            dt.Columns.Add("출처", GetType(String))
            dt.Columns.Add("학기", GetType(String))
            dt.Columns.Add("날짜", GetType(String))
            dt.Columns.Add("교과명", GetType(String))
            dt.Columns.Add("단원명", GetType(String))
            dt.Columns.Add("차시", GetType(String))
            dt.Columns.Add("학습주제", GetType(String))
            dt.Columns.Add("관련영역1", GetType(String))
            dt.Columns.Add("관련영역2", GetType(String))
            dt.Columns.Add("관련영역3", GetType(String))
            dt.Columns.Add("시수", GetType(String))
            dt.Columns.Add("핵심역량", GetType(String))
            dt.Columns.Add("활동내용", GetType(String))
            dt.Columns.Add("순번정렬", GetType(Integer))     ' 반복 블록 내 물리행 (정렬·멀티라인 순번 공용)
            dt.Columns.Add("교과코드", GetType(String))
            dt.Columns.Add("대단원", GetType(String))       ' 블록의 대단원 행 텍스트
            dt.Columns.Add("쪽수", GetType(String))         ' 차시 행의 쪽수 열
            dt.Columns.Add("비고", GetType(String))         ' 차시 행의 비고 열
            Return dt
        End Function

#End Region

#Region "모드2: 교육과정2 DB → 차시 DataTable (시트 재사용 직렬 펼침)"

        ''' <summary>
        ''' 단일 (학기·교과)에 저장된 교육과정2 JSON 하나를 펴서 dt에 행 추가.
        ''' JSON의 colCount가 60 이하이면 채우는양식_창체를 사용한다.
        ''' </summary>
        Public Sub AppendChasiRowsFromJson(ByVal dt As DataTable, ByVal 학기 As String, ByVal 교과코드 As String, ByVal 교과명 As String, ByVal json As String)
            ' A null table or empty JSON adds nothing and raises nothing, as do a missing template
            ' file and a template with no sheets below.
            If dt Is Nothing OrElse String.IsNullOrEmpty(json) Then Return

            ' Form type starts from whether the code is in FormChangcheCodes, but a "colCount" in
            ' the JSON overrides it: "colCount": 48 gives 48 <= 60 and the 창체 form, while
            ' "colCount": 72 picks the 교과 form even for a listed code.
            Dim isChangche = FormChangcheCodes.Contains(교과코드)
            Dim m = System.Text.RegularExpressions.Regex.Match(json, """colCount""\s*:\s*(\d+)")
            If m.Success Then isChangche = Integer.Parse(m.Groups(1).Value) <= 60

            ' Item1 of the returned pair is used as the template's file path.
            Dim tpl = FormTemplateFile(isChangche)
            If Not File.Exists(tpl.Item1) Then Return

            Dim fp As FpSpread = Nothing
            Try
                ' A fresh hidden spread is opened for this single call and disposed in Finally,
                ' unlike the batch builder below, which reuses one spread per form type.
                fp = New FpSpread()
                fp.Visible = False
                fp.Size = New Size(100, 100)
                fp.Open(tpl.Item1)
                If fp.Sheets.Count = 0 Then Return
                Dim s = fp.Sheets(0)
                ' The JSON is applied to the template's first sheet, and ExtractRowsFromGrid reads
                ' the grid back as a table whose columns are mapped one by one below.
                CurriculumGridJson.ApplyJsonToSheet(s, json, 0, Nothing, False)
                Dim vdt = ExtractRowsFromGrid(s, isChangche)

                For Each r As DataRow In vdt.Rows
                    ' DBNull cells become "" so every string column gets a value.
                    Dim de = If(r("de") Is DBNull.Value, "", r("de").ToString())
                    Dim so = If(r("so") Is DBNull.Value, "", r("so").ToString())
                    Dim newRow = dt.NewRow()
                    ' _gridRow feeds both id and 순번정렬, so id repeats across subjects and semesters
                    ' and is not a unique key.
                    newRow("id") = Convert.ToInt32(r("_gridRow"))
                    ' Rows built from stored JSON are tagged "기" in 출처 and left without a 날짜.
                    newRow("출처") = "기"
                    newRow("학기") = 학기
                    newRow("날짜") = ""
                    newRow("교과명") = 교과명
                    ' 단원명 takes so when it has non-blank text, else de; e.g. so "  " and de "1. 수와
                    ' 연산" give 단원명 "1. 수와 연산", while 대단원 always keeps de.
                    newRow("단원명") = If(so.Trim() <> "", so, de)
                    newRow("차시") = If(r("cha") Is DBNull.Value, "", r("cha").ToString())
                    newRow("학습주제") = If(r("ju") Is DBNull.Value, "", r("ju").ToString())
                    newRow("관련영역1") = If(r("k1") Is DBNull.Value, "", r("k1").ToString())
                    newRow("관련영역2") = If(r("k2") Is DBNull.Value, "", r("k2").ToString())
                    newRow("관련영역3") = If(r("k3") Is DBNull.Value, "", r("k3").ToString())
                    newRow("시수") = If(r("sisu") Is DBNull.Value, "", r("sisu").ToString())
                    newRow("핵심역량") = If(r("haek") Is DBNull.Value, "", r("haek").ToString())
                    newRow("활동내용") = If(r("hal") Is DBNull.Value, "", r("hal").ToString())
                    newRow("순번정렬") = Convert.ToInt32(r("_gridRow"))
                    newRow("교과코드") = 교과코드
                    newRow("대단원") = de
                    newRow("쪽수") = If(r("jok") Is DBNull.Value, "", r("jok").ToString())
                    newRow("비고") = If(r("bigo") Is DBNull.Value, "", r("bigo").ToString())
                    dt.Rows.Add(newRow)
                Next
            Catch
                Throw
            Finally
                ' Disposal errors are ignored so they cannot replace an exception already thrown
                ' from the Try body.
                Try
                    If fp IsNot Nothing Then fp.Dispose()
                Catch
                End Try
            End Try
        End Sub

        ' ─── 모드2 학년단위 DataTable 캐시 ────────
        ' 키는 (학년·연도). 학기/과목 필터는 메모리 재필터.

        Public Sub InvalidateCurri2Cache()
            ' Dropping table and key makes the next GetCurri2ChasiRows call rebuild from the DB;
            ' otherwise the cached grade table is reused even after stored JSON changes.
            SyncLock _c2Lock
                _c2Cache = Nothing
                _c2Key = ""
            End SyncLock
        End Sub

        ''' <summary>
        ''' 교육과정2에서 (학년·학기·과목) 조건에 해당하는 DB 행들을 DataTable로 변환한다.
        '''   - 캐시 미스 시 BuildCurri2ChasiRows로 학년 전체(1/2학기 · 전과목)를 한 번에 빌드
        '''   - 학년·연도 키로 DataTable 캐시 보관, 재호출 시 메모리 재필터로 즉시 반환
        ''' </summary>
        Public Function GetCurri2ChasiRows(ByVal 학년 As Integer, ByVal 학기필터 As String, ByVal 과목필터 As String, ByVal 연도 As String) As DataTable
            ' The key holds only grade and year, e.g. 학년 3 gives "3|" followed by the 연도 text,
            ' because the cached table always covers both semesters and every subject.
            Dim cacheKey = CStr(학년) & "|" & 연도
            Dim cached As DataTable = Nothing

            ' The lock covers only reading and storing the reference; the build runs outside it,
            ' so two callers missing at once may both build and the later store replaces the
            ' earlier table.
            SyncLock _c2Lock
                If _c2Cache IsNot Nothing AndAlso _c2Key = cacheKey Then
                    cached = _c2Cache
                End If
            End SyncLock

            If cached Is Nothing Then
                ' 캐시 미스: 전체(학기·과목) 조건으로 빌드 후 저장
                cached = BuildCurri2ChasiRows(학년, 연도)
                SyncLock _c2Lock
                    _c2Cache = cached
                    _c2Key = cacheKey
                End SyncLock
            End If

            ' Filtering runs on every call, hit or miss.
            Return FilterCurri2(cached, 학기필터, 과목필터)
        End Function

        ''' <summary>
        ''' 학기·과목 필터를 DataTable에 적용해 요청된 부분만 반환한다.
        ''' </summary>
        Private Function FilterCurri2(ByVal src As DataTable, ByVal 학기필터 As String, ByVal 과목필터 As String) As DataTable
            ' Nothing and surrounding spaces count as blank, so " 1학기 " matches rows whose 학기 is
            ' "1학기".
            Dim 학기 As String = If(학기필터, "").Trim()
            Dim 과목 As String = If(과목필터, "").Trim()
            Dim 전학기 = (학기 = "" OrElse 학기 = "전체")
            Dim 전과목 = (과목 = "" OrElse 과목 = "전과목")
            ' With no narrowing the cached table itself is returned, not a copy, so rows the
            ' caller adds or changes also show up in later calls until the cache is invalidated.
            If 전학기 AndAlso 전과목 Then Return src

            ' Clone copies only the schema; ImportRow then copies each kept row, so a filtered
            ' result is independent of the cache.
            Dim dst As DataTable = src.Clone()
            For Each row As DataRow In src.Rows
                If Not 전학기 AndAlso row("학기").ToString() <> 학기 Then Continue For
                ' The subject filter compares 교과코드, not 교과명; e.g. 학기필터 "2학기" with 과목필터 "전과목" keeps
                ' every 2학기 row of all subjects.
                If Not 전과목 AndAlso row("교과코드").ToString() <> 과목 Then Continue For
                dst.ImportRow(row)
            Next
            Return dst
        End Function

        ''' <summary>
        ''' [순수 로직] 교육과정2 DB → 차시 DataTable 빌드 (캐시 우회, 직접 빌드).
        ''' (학년·학기 전체·과목 전체)를 기준으로 학기별 DB 조회 후 직렬로 시트를 펴서 평탄화.
        ''' 시트는 (채우는양식_교과 / 채우는양식_창체) 각각 최대 1회씩 열어 재사용.
        ''' </summary>
        Private Function BuildCurri2ChasiRows(ByVal 학년 As Integer, ByVal 연도 As String) As DataTable
            ' With 학기 fixed to "전체" and 과목 to "", the loops below cover 1학기 then 2학기 and every
            ' subject row returned for each.
            Dim 학기 As String = "전체"
            Dim 과목 As String = ""
            ' LoadCount counts full builds; Interlocked keeps the increment correct when builds
            ' run on several threads.
            Interlocked.Increment(LoadCount)
            Dim dt As DataTable = NewChasiTable()
            ' Each form type gets at most one spread for the whole build; both are disposed on any
            ' exception and again after the loops.
            Dim fpChee As FpSpread = Nothing       ' 교과 템플릿
            Dim fpChang As FpSpread = Nothing      ' 창체 템플릿
            Dim sw As Stopwatch = System.Diagnostics.Stopwatch.StartNew()
            Dim openCount = 0, reuseCount = 0

            '  학기 필터: "전체" / "" → 1학기·2학기 양쪽
            Dim 학기들 As String()
            If String.IsNullOrEmpty(학기) OrElse 학기 = "전체" Then
                학기들 = New String() {"1학기", "2학기"}
            Else
                학기들 = New String() {학기}
            End If

            ' 과목 필터: "전과목" = ""
            Dim 과목필터 As String = If(과목, "")
            If 과목필터 = "전과목" Then 과목필터 = ""

            ' 시트는 학년단위로 보관 — 학기 × 과목 조합 전체에서 재사용
            For Each 해당학기 In 학기들
                Dim rdt As DataTable = Nothing
                Try
                    ' If the query throws, spreads already opened are disposed before the
                    ' exception is passed up.
                    rdt = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetAll교육과정2목록(학년, 해당학기, 연도)
                Catch
                    If fpChee IsNot Nothing Then fpChee.Dispose()
                    If fpChang IsNot Nothing Then fpChang.Dispose()
                    Throw
                End Try
                ' If the query returns nothing, that semester is skipped and the build
                ' continues with the other one.
                If rdt Is Nothing Then Continue For

                For Each r As DataRow In rdt.Rows
                    Dim code = r("교과코드").ToString()
                    Dim name = r("교과명").ToString()
                    ' 데이터 holds the grid JSON; rows whose JSON is empty are skipped below.
                    Dim json = r("데이터").ToString()

                    ' 교과코드 필터 ("" = 전과목)
                    If 과목필터 <> "" AndAlso code <> 과목필터 Then Continue For

                    If String.IsNullOrEmpty(json) Then Continue For

                    Dim isChangche = FormChangcheCodes.Contains(code)
                    Dim mm = System.Text.RegularExpressions.Regex.Match(json, """colCount""\s*:\s*(\d+)")
                    If mm.Success Then isChangche = Integer.Parse(mm.Groups(1).Value) <= 60

                    Dim tpl = FormTemplateFile(isChangche)
                    ' A missing template skips just this subject.
                    If Not File.Exists(tpl.Item1) Then Continue For

                    '  (채우는양식_교과/창체) 각각 초회 개방 후 학년루프 종료까지 공유 보관
                    Try
                        ' fp is the spread held for this form type; isFirst is true only when that
                        ' type has not been opened yet in this build.
                        Dim fp As FpSpread = If(isChangche, fpChang, fpChee)
                        Dim isFirst As Boolean = (fp Is Nothing)
                        If isFirst Then
                            fp = New FpSpread()
                            fp.Visible = False
                            fp.Size = New Size(100, 100)
                            ' The spread is stored in its slot before Open, so if Open throws, the
                            ' outer Catch still disposes it.
                            If isChangche Then fpChang = fp Else fpChee = fp
                            fp.Open(tpl.Item1)
                            ' openCount and reuseCount feed only the timing log; opens never
                            ' exceed 2 per build.
                            openCount += 1
                        Else
                            reuseCount += 1
                        End If

                        Try
                            ' A template with no sheets skips the subject but keeps the spread for
                            ' later subjects of the same form.
                            If fp.Sheets.Count = 0 Then Continue For
                            Dim s = fp.Sheets(0)

                            '  재사용 시트면 JSON 적용 전에 잔류값 클리어
                            If Not isFirst Then
                                Try
                                    ' A reused sheet still holds the previous subject's values;
                                    ' clearing data only (the last argument) over the whole sheet
                                    ' keeps template formatting while removing those values before
                                    ' the new JSON is applied.
                                    s.ClearRange(0, 0, s.RowCount, s.ColumnCount, True)
                                Catch
                                End Try
                            End If
                            CurriculumGridJson.ApplyJsonToSheet(s, json, 0, Nothing, False)
                            Dim vdt = ExtractRowsFromGrid(s, isChangche)

                            For Each r2 As DataRow In vdt.Rows
                                Dim de = If(r2("de") Is DBNull.Value, "", r2("de").ToString())
                                Dim so = If(r2("so") Is DBNull.Value, "", r2("so").ToString())
                                ' 단원명: so(단원)가 비면 de(대단원) 사용
                                Dim 단원명 = If(so.Trim() <> "", so, de)
                                ' The physical grid row serves as both id and 순번정렬, so rows sort
                                ' within one subject but id is not unique in the table.
                                Dim 순번물리행 = Convert.ToInt32(r2("_gridRow"))
                                Dim newRow = dt.NewRow()
                                newRow("id") = 순번물리행
                                newRow("출처") = "기"
                                ' 학기 comes from the loop, not from the JSON.
                                newRow("학기") = 해당학기
                                newRow("날짜") = ""
                                newRow("교과명") = name
                                newRow("단원명") = 단원명
                                newRow("차시") = If(r2("cha") Is DBNull.Value, "", r2("cha").ToString())
                                newRow("학습주제") = If(r2("ju") Is DBNull.Value, "", r2("ju").ToString())
                                newRow("관련영역1") = If(r2("k1") Is DBNull.Value, "", r2("k1").ToString())
                                newRow("관련영역2") = If(r2("k2") Is DBNull.Value, "", r2("k2").ToString())
                                newRow("관련영역3") = If(r2("k3") Is DBNull.Value, "", r2("k3").ToString())
                                newRow("시수") = If(r2("sisu") Is DBNull.Value, "", r2("sisu").ToString())
                                newRow("핵심역량") = If(r2("haek") Is DBNull.Value, "", r2("haek").ToString())
                                newRow("활동내용") = If(r2("hal") Is DBNull.Value, "", r2("hal").ToString())
                                '  순번정렬 = 반복 블록 내 물리행
                                newRow("순번정렬") = 순번물리행
                                newRow("교과코드") = code
                                newRow("대단원") = de
                                newRow("쪽수") = If(r2("jok") Is DBNull.Value, "", r2("jok").ToString())
                                newRow("비고") = If(r2("bigo") Is DBNull.Value, "", r2("bigo").ToString())
                                dt.Rows.Add(newRow)
                            Next
                        Finally
                        End Try
                    Catch
                        ' Any failure in opening, applying or extracting disposes both spreads and
                        ' rethrows, so the partly filled dt is never returned.
                        If fpChee IsNot Nothing Then fpChee.Dispose()
                        If fpChang IsNot Nothing Then fpChang.Dispose()
                        Throw
                    End Try
                Next
            Next

            ' 학년단위 시트 Dispose — 양식 1학년당 최대 1회 Open
            Try
                ' Normal-path disposal; errors are ignored so the finished table is still
                ' returned.
                If fpChee IsNot Nothing Then fpChee.Dispose()
            Catch
            End Try
            Try
                If fpChang IsNot Nothing Then fpChang.Dispose()
            Catch
            End Try
            sw.Stop()
            Try
                ' Appends one timing line to starttiming.log in the base directory as UTF-8; e.g.
                ' 40 subject JSONs of one form type log 1 open and 39 reuses. Write failures are
                ' ignored.
                System.IO.File.AppendAllText(
                    System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "starttiming.log"),
                    String.Format("      [교육과정2 펴기] {0}학년 {1}행 · 양식 열기 {2}회 · 재사용 {3}회 · {4}ms",
                                  학년, dt.Rows.Count, openCount, reuseCount, sw.ElapsedMilliseconds) & System.Environment.NewLine,
                    System.Text.Encoding.UTF8)
            Catch
            End Try
            Return dt
        End Function

#End Region

#Region "모드2: 교육과정2 관련영역 수정 → 교육과정2 DB 즉시 반영 (일괄 처리)"

        ''' <summary>
        ''' 수집된 교육과정2 관련영역 수정(edits)을 (학년·학기·교과코드) 단위로 합쳐 일괄 저장한다.
        ''' 조합별 JSON을 양식 시트에 1회 로드한 뒤 해당 조합의 모든 수정을 한꺼번에 적용하고,
        ''' 시트에서 JSON을 추출해 저장한다. 단계별 소요 시간은 SyncTiming에 기록한다.
        ''' </summary>
        Public Function SyncRelatedAreasToCurri2(ByVal 연도 As String, ByVal edits As List(Of Curri2AreaEdit)) As Integer
            ' Returns the number of groups whose JSON was saved; null or empty input returns 0
            ' without touching the DB or SyncTiming.
            If edits Is Nothing OrElse edits.Count = 0 Then Return 0

            ' (학년·학기·교과코드)별로 그룹 구성, 교과명은 첫 edit에서 가져옴
            Dim groups As New Dictionary(Of String, List(Of Curri2AreaEdit))
            Dim groupName As New Dictionary(Of String, String)
            For Each e In edits
                ' Null edits and edits without 교과코드 are dropped; the rest are grouped by
                ' "학년|학기|교과코드", e.g. 3, "1학기" and code X give "3|1학기|X".
                If e Is Nothing OrElse String.IsNullOrEmpty(e.교과코드) Then Continue For
                Dim key = e.학년 & "|" & e.학기 & "|" & e.교과코드
                Dim lst As List(Of Curri2AreaEdit) = Nothing
                If Not groups.TryGetValue(key, lst) Then
                    lst = New List(Of Curri2AreaEdit)
                    groups(key) = lst
                    ' Only the first edit's 교과명 is kept per group, and it is the name passed to
                    ' Save교육과정2.
                    groupName(key) = e.교과명
                End If
                lst.Add(e)
            Next

            Dim totalTplOpen As Long = 0, totalJsonToSheet As Long = 0
            Dim totalEdits As Long = 0, totalJsonToStr As Long = 0, totalSave As Long = 0, totalReflect As Long = 0
            Dim subwatch = New Stopwatch()
            ' Spreads from TemplateCache are reused across groups and across calls and are not
            ' disposed here.
            Dim tpl = TemplateCache()
            Dim suc = 0

            Try
                For Each kvp In groups
                    Dim parts = kvp.Key.Split("|"c)
                    ' The key is split back on "|", so 학기 and 교과코드 values must not contain "|" for
                    ' the three parts to come back intact.
                    Dim 학년 = Integer.Parse(parts(0))
                    Dim 학기 = parts(1)
                    Dim 교과 = parts(2)
                    Dim 교과명 = groupName(kvp.Key)

                    Try
                        Dim json = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get교육과정2(학년, 학기, 교과, 연도)
                        ' Groups with no stored JSON are skipped and not counted in the return
                        ' value.
                        If String.IsNullOrEmpty(json) Then Continue For

                        Dim isChangche = FormChangcheCodes.Contains(교과)
                        Dim mm = System.Text.RegularExpressions.Regex.Match(json, """colCount""\s*:\s*(\d+)")
                        If mm.Success Then isChangche = Integer.Parse(mm.Groups(1).Value) <= 60
                        '  관련영역 물리 열과 관련영역 합계 열
                        Dim relCols = If(isChangche, {10, 11, 12}, {41, 42, 43})
                        Dim relColTotal As Integer = If(isChangche, 35, 25)

                        Dim fpInfo = FormTemplateFile(isChangche)
                        If Not File.Exists(fpInfo.Item1) Then Continue For

                        ' TemplateCache는 (채우는양식_교과/창체) 형식별로 1회만 열고, FpSpread는 닫지 않고 유지한다.
                        subwatch.Restart()
                        Dim pooledSpread As FpSpread = Nothing
                        ' The first group needing a form type opens its template and stores it in
                        ' the pool; later groups and later calls reuse it.
                        If Not tpl.TryGetValue(isChangche, pooledSpread) Then
                            pooledSpread = New FpSpread()
                            pooledSpread.Visible = False
                            pooledSpread.Size = New Size(100, 100)
                            pooledSpread.Open(fpInfo.Item1)
                            tpl(isChangche) = pooledSpread
                        End If
                        ' Each total sums across groups and is reported only through SyncTiming.
                        totalTplOpen += subwatch.ElapsedMilliseconds

                        Try
                            If pooledSpread.Sheets.Count = 0 Then Continue For
                            Dim s = pooledSpread.Sheets(0)

                            ' JSON 적용 전 전체 셀 값 클리어 (재사용 시트의 잔류값 제거)
                            subwatch.Restart()
                            ' Every non-empty cell is set to Nothing before loading, so values
                            ' from an earlier group or call on this pooled sheet cannot leak into
                            ' the saved JSON.
                            For cr = 0 To s.RowCount - 1
                                For cc = 0 To s.ColumnCount - 1
                                    If s.Cells(cr, cc).Value IsNot Nothing Then s.Cells(cr, cc).Value = Nothing
                                Next
                            Next
                            CurriculumGridJson.ApplyJsonToSheet(s, json, 0, Nothing, False)
                            totalJsonToSheet += subwatch.ElapsedMilliseconds

                            ' 일괄 수정 (이 조합의 모든 edits 한꺼번에)
                            subwatch.Restart()
                            Dim anyApplied = False
                            For Each ge In kvp.Value
                                Dim rr = ge.물리행
                                ' Edits pointing outside the sheet's rows are skipped; each column
                                ' write is also skipped when the sheet is narrower than that
                                ' column.
                                If rr < 0 OrElse rr >= s.RowCount Then Continue For
                                If relCols(0) < s.ColumnCount Then s.Cells(rr, relCols(0)).Value = If(ge.관1, "")
                                If relCols(1) < s.ColumnCount Then s.Cells(rr, relCols(1)).Value = If(ge.관2, "")
                                If relCols(2) < s.ColumnCount Then s.Cells(rr, relCols(2)).Value = If(ge.관3, "")
                                If relColTotal < s.ColumnCount Then
                                    Dim tokens As New List(Of String)
                                    ' The combined cell keeps only non-blank values, trimmed, in
                                    ' 관1, 관2, 관3 order; e.g. " A ", "" and "C" give "A,C", while
                                    ' the single cells get the raw values with Nothing written as
                                    ' "".
                                    For Each t In {ge.관1, ge.관2, ge.관3}
                                        If Not String.IsNullOrWhiteSpace(t) Then tokens.Add(t.Trim())
                                    Next
                                    s.Cells(rr, relColTotal).Value = String.Join(",", tokens)
                                End If
                                anyApplied = True
                            Next
                            totalEdits += subwatch.ElapsedMilliseconds
                            ' If every edit in the group was out of range, nothing is serialized
                            ' or saved.
                            If Not anyApplied Then Continue For

                            ' 시트 → JSON → DB 저장 (그룹당 1회)
                            subwatch.Restart()
                            ' The whole edited sheet is serialized, so the saved JSON replaces the
                            ' stored one for this 학년·학기·교과 rather than patching it.
                            Dim newJson = CurriculumGridJson.SheetToJson(s, 0, -1)
                            totalJsonToStr += subwatch.ElapsedMilliseconds

                            subwatch.Restart()
                            ' The JSON is saved before the normalized update, and the sheet passed
                            ' on already holds the edited values, so both stores are updated from
                            ' the same grid.
                            DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Save교육과정2(학년, 학기, 교과, 교과명, 연도, newJson)
                            totalSave += subwatch.ElapsedMilliseconds
                            ' suc counts a group once its save returns, before the normalized
                            ' update runs.
                            suc += 1

                            ' 정규화 테이블 반영
                            subwatch.Restart()
                            Try
                                ' A failure here is passed up after the JSON was already saved, so
                                ' the caller reports the save as failed instead of counting it.
                                SyncRelatedAreasToNormalized(학년, 학기, 교과, 연도, s, kvp.Value, isChangche)
                            Catch
                                Throw
                            End Try
                            totalReflect += subwatch.ElapsedMilliseconds
                        Finally
                        End Try

                    Catch
                        Throw
                    End Try
                Next
            Finally
            End Try

            ' SyncTiming is set only after all groups finish; an exception from any group leaves
            ' it unchanged and earlier groups' saves in place.
            SyncTiming = "과목 " & groups.Count & "개 · 템플릿열기 " & totalTplOpen & " · JSON→시트 " & totalJsonToSheet & " · 셀수정 " & totalEdits & " · 시트→JSON " & totalJsonToStr & " · DB저장 " & totalSave & " · 정규화반영 " & totalReflect & " (ms)"

            Return suc
        End Function

        ''' <summary>
        ''' 교육과정2 JSON 로드가 반영된 시트를 기준으로 정규화 테이블(교육과정)의 관련영역을 갱신한다.
        ''' 1) 시트를 스캔하여 물리행 → 순번 매핑 생성
        '''    순번 증가 조건: 안내 행이 아니고 COL 1 / 2 / 3 / 24 / 27 / 31 중 어디든 내용 존재
        ''' 2) 차시·학습주제 대조 열: 창체(col 4/3), 교과(col 27/31)
        ''' </summary>
        Private Sub SyncRelatedAreasToNormalized(ByVal 학년 As Integer, ByVal 학기 As String, ByVal code As String, ByVal 연도 As String,
                                                    ByVal s As SheetView, ByVal edits As List(Of Curri2AreaEdit), ByVal isChangche As Boolean)
            '  시트 내부에서 물리행별 순번을 직접 매핑해 사용
            Dim 시트행순번 As New Dictionary(Of Integer, Integer)
            ' Sequence numbers start at 1 and advance only on rows that are not notice rows and
            ' have text in column 1, 2, 3, 24, 27 or 31; e.g. row 0 notice, row 1 blank, rows 2
            ' and 3 filled map 2 to 1 and 3 to 2.
            Dim nextNum = 1
            For r = 0 To s.RowCount - 1
                If IsCurriNoticeRow(s, r) Then Continue For
                Dim hasBc = False
                For Each c0 In {1, 2, 3, 24, 27, 31}
                    If c0 < s.ColumnCount AndAlso Not String.IsNullOrWhiteSpace(CurriCell(s, r, c0)) Then
                        hasBc = True : Exit For
                    End If
                Next
                If Not hasBc Then Continue For
                시트행순번(r) = nextNum
                nextNum += 1
            Next

            '  차시·학습주제 대조 열: 창체(col 4/3), 교과(col 27/31)
            Dim relACol = If(isChangche, 4, 27)
            Dim relCCol = If(isChangche, 3, 31)

            ' One connection serves every UPDATE of this group; each edit runs its own statement.
            Using con = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetConnection()
                For Each ge In edits
                    If ge Is Nothing Then Continue For
                    Dim 순번 As Integer
                    ' Edits on rows that got no sequence number, such as notice or blank rows,
                    ' update nothing.
                    If Not 시트행순번.TryGetValue(ge.물리행, 순번) Then Continue For
                    ' The sheet text in column 4 (창체) or 27 (교과) is compared with 차시, and the text
                    ' in column 3 or 31 with 학습주제, both trimmed just as the SQL trims the stored
                    ' values.
                    Dim curActivity = CurriCell(s, ge.물리행, relACol).Trim()
                    Dim curChapter = CurriCell(s, ge.물리행, relCCol).Trim()
                    ' 관련영역전체: 빈값 아닌 관1/관2/관3의 토큰만 결합
                    Dim tokens As New List(Of String)
                    For Each t In {ge.관1, ge.관2, ge.관3}
                        If Not String.IsNullOrWhiteSpace(t) Then tokens.Add(t.Trim())
                    Next

                    ' The WHERE clause needs 순번 plus matching 차시 and 학습주제 text, so when the stored
                    ' row's number or text differs, zero rows change and no error is raised; 수정일
                    ' gets the local time.
                    Using cmd As New SQLiteCommand(
                        "UPDATE 교육과정 SET 관련영역1=@k1, 관련영역2=@k2, 관련영역3=@k3, " &
                        "관련영역전체=@kall, 수정일=datetime('now','localtime') " &
                        "WHERE 학년=@g AND 학기=@h AND 교과코드=@c AND 연도=@y " &
                        "AND 순번=@n AND TRIM(COALESCE(차시,''))=@cha AND TRIM(COALESCE(학습주제,''))=@ju", con)
                        cmd.Parameters.AddWithValue("@k1", If(ge.관1, ""))
                        cmd.Parameters.AddWithValue("@k2", If(ge.관2, ""))
                        cmd.Parameters.AddWithValue("@k3", If(ge.관3, ""))
                        ' The same comma-joined list of non-blank values written to the sheet's
                        ' combined column.
                        cmd.Parameters.AddWithValue("@kall", String.Join(",", tokens))
                        cmd.Parameters.AddWithValue("@g", 학년)
                        cmd.Parameters.AddWithValue("@h", 학기)
                        cmd.Parameters.AddWithValue("@c", code)
                        cmd.Parameters.AddWithValue("@y", 연도)
                        cmd.Parameters.AddWithValue("@n", 순번)
                        cmd.Parameters.AddWithValue("@cha", curActivity)
                        cmd.Parameters.AddWithValue("@ju", curChapter)
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            End Using
        End Sub

#End Region

    End Module

End Namespace
