' Manages the related-area tags that lesson rows carry for one school grade, using the local
' SQLite database and a per-grade master list. The master list comes from 관련영역;
' EnsureMasterFromWeb can replace it once per grade and year with the web copy while keeping names
' that exist only locally. The counting methods tally how often each area name appears in lesson
' rows, split into 1학기 and 2학기 and keyed by the StripBuho form of the name.
' GetAllCurriculumUnified merges grade-event rows and fixed-time rows into one fixed DataTable
' shape. LastError is shared state: GetMasterList and GetAllCurriculumUnified write caught
' exception messages into it, and EnsureMasterFromWeb clears it before calling GetMasterList so it
' can tell whether that call failed.
Namespace Data
Partial Public Module RelatedAreaService

    ''' <summary>
    ''' Holds the message of the last exception caught by GetMasterList or GetAllCurriculumUnified.
    ''' GetMasterList never clears it on success, so a caller that needs to check that call must
    ''' reset it first.
    ''' </summary>
    Public LastError As String = ""

    Private Const DictBuho As String = "◆◇♣♧♠♥★☆●○◎▶▷◀◁▲△▼▽■□※◈♤♡†‡*·•~"

    ''' <summary>
    ''' Subject code sets for grade bands 1–2, 3–4 and 5–6, chosen by GetSubjectCodes. The arrays
    ''' are returned as-is, not copied, so a caller that changes an element changes it for every
    ''' later caller.
    ''' </summary>
    Private ReadOnly codes12() As String = {"국", "수", "통", "종", "융", "자", "동", "진"}
    Private ReadOnly codes34() As String = {"국", "사", "도", "수", "과", "체", "음", "미", "영", "통", "종", "융", "자", "동", "진"}
    Private ReadOnly codes56() As String = {"국", "사", "도", "수", "과", "실", "체", "음", "미", "영", "통", "종", "융", "자", "동", "진"}

    ''' <summary>
    ''' Ordinal comparer, so keys match only on exact characters with no culture or case folding.
    ''' </summary>
    Private ReadOnly _dictTopicCache As New Dictionary(Of String, Dictionary(Of String, Tuple(Of Integer, Integer, Integer)))(StringComparer.Ordinal)

    Private ReadOnly StdGuardTerms() As String = {"인성교육", "감성교육", "감수성교육", "양성평등교육", "탄력성교육", "적성교육", "창의성교육", "다양성교육", "사회성교육", "도덕성교육", "생활안전", "생활안전교육", "교통안전", "교통안전교육", "재난안전", "재난안전교육", "신변안전", "식품안전", "사이버안전", "실험실안전", "과학실안전", "학교폭력예방", "학교폭력예방교육", "가정폭력예방", "성폭력예방", "성희롱예방", "자살예방", "약물중독예방", "인터넷중독예방", "사이버중독예방", "도박중독예방", "흡연예방", "음주예방", "다문화이해교육", "장애이해교육", "통일이해교육", "세계시민교육", "민주시민교육", "디지털시민교육"}

    Private _chasiCacheKey As String = ""
    Private _chasiCache As DataTable = Nothing
    Private _chasiCacheHit As Boolean = False
    Private _backupDoneThisSession As Boolean = False
    Private _dateMapKey As String = ""
    Private _dateMap As Dictionary(Of String, String) = Nothing
    Private _chasiHooked As Boolean = False
    Private ReadOnly _chasiLock As New Object
    Private _suppressInvalidate As Boolean = False
    Public ApplyTiming As String = ""
    Private ReadOnly _masterWebTried As New HashSet(Of Integer)

    ''' <summary>
    ''' Names are compared only after StripBuho and Trim, and a blank slot never counts as a
    ''' duplicate. For example, ("a", "", "a") reaches the third branch and returns True, while ("",
    ''' "", "x") returns False.
    ''' </summary>
    Public Function HasDuplicateAreas(area1 As String, area2 As String, area3 As String) As Boolean
        Dim stripped1 As String = StripBuho(If(area1, "")).Trim()
        Dim stripped2 As String = StripBuho(If(area2, "")).Trim()
        Dim stripped3 As String = StripBuho(If(area3, "")).Trim()
        If stripped1 <> "" AndAlso stripped1 = stripped2 Then
            Return True
        ElseIf stripped2 <> "" AndAlso stripped2 = stripped3 Then
            Return True
        ElseIf stripped1 <> "" AndAlso stripped1 = stripped3 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Null counts as blank. Unlike HasDuplicateAreas, nothing is stripped here, so a value holding
    ''' only whitespace counts as unset but a value holding only a symbol does not.
    ''' </summary>
    Public Function IsAreaUnset(area1 As String, area2 As String, area3 As String) As Boolean
        Return If(area1, "").Trim() = "" AndAlso If(area2, "").Trim() = "" AndAlso If(area3, "").Trim() = ""
    End Function

    '핵심 키워드 검색
    Public Function SearchRowMatches(keyword As String, 출처 As String,
                                   단원명 As String, 학습주제 As String,
                                   area1 As String, area2 As String, area3 As String,
                                   relScope As Boolean, subjScope As Boolean) As Boolean

        ' The source filter runs before the keyword check, so it still applies when the keyword is
        ' empty. Rows labelled 학년행사 or 고정, as GetAllCurriculumUnified produces them, fail this
        ' filter.
        If subjScope Then
            Dim src = If(출처, "").Trim()
            If src <> "기" AndAlso src <> "교육과정" Then Return False
        End If

        Dim kw = If(keyword, "").Trim()
        ' An empty or whitespace-only keyword matches every row that passes the source filter.
        If kw = "" Then Return True

        ' String.Contains is ordinal and case-sensitive. The keyword is trimmed, but the fields
        ' are searched as stored.
        If If(단원명, "").Contains(kw) OrElse If(학습주제, "").Contains(kw) Then Return True
        ' Area names are searched raw, not in their StripBuho form, so a keyword can also match
        ' marker characters inside an area name.
        If relScope Then
            If If(area1, "").Contains(kw) OrElse If(area2, "").Contains(kw) OrElse If(area3, "").Contains(kw) Then Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Grades 2 and below, including zero and negatives, get codes12 (8 codes); grades 3–4 get
    ''' codes34 (15 codes); anything above 4 gets codes56 (16 codes).
    ''' </summary>
    Public Function GetSubjectCodes(thak As Integer) As String()
        If thak <= 2 Then Return codes12
        If thak <= 4 Then Return codes34
        Return codes56
    End Function

    '학년에 따른 고정영역 리스트
    Public Function GetMasterList(thak As Integer) As DataTable
        Dim dt As New DataTable
        Try
            Using conn As SQLite.SQLiteConnection = LanleNixDb.GetConnection()
                ' Rows are ordered by 순번, which EnsureMasterFromWeb renumbers from 1 whenever it
                ' rewrites a grade.
                Dim sql = "SELECT 순번, 부호, 영역명, 시수, 비고 FROM 관련영역 WHERE 학년=@h ORDER BY 순번"
                Using cmd As New SQLite.SQLiteCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@h", thak)
                    Using da As New SQLite.SQLiteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            LastError = ex.Message
            ' On failure the caller still gets the five expected columns, so code that binds to
            ' the table can use the empty result. If Fill had already created the columns,
            ' whatever it read is kept.
            If dt.Columns.Count = 0 Then
                dt.Columns.Add("순번", GetType(Integer))
                dt.Columns.Add("부호", GetType(String))
                dt.Columns.Add("영역명", GetType(String))
                dt.Columns.Add("시수", GetType(String))
                dt.Columns.Add("비고", GetType(String))
            End If
        End Try
        Return dt
    End Function

    ''' <summary>[관련영역] 웹 마스터를 로컬에 보충 (1회 플래그)</summary>
    Public Function EnsureMasterFromWeb(thak As Integer) As Boolean
        Try
            ' The flag is keyed by grade and school year. Once it is "1", the method returns False
            ' without any web call.
            Dim flagKey = "관련영역웹당김_" & thak & "_" & AppSettings.gYear
            If LanleNixDb.GetSetting(flagKey, "") = "1" Then Return False

            Dim loKey = thak & "학년"
            Dim webRows = DevExpress.WindowsMailClient.Win.Services.LanleNixWebApi.Load관련영역FromWeb(AppSettings.gCity, AppSettings.gSchool, loKey)
            ' An empty or missing web result leaves the local rows untouched and the flag unset,
            ' so a later call tries again.
            If webRows Is Nothing OrElse webRows.Count = 0 Then Return False

            ' 웹 영역명 집합 (로컬에만 있는 영역 보존용)
            Dim webSet As New HashSet(Of String)(StringComparer.Ordinal)
            For Each rr In webRows
                Dim nm = (If(rr.ContainsKey("영역명"), rr("영역명"), "")).Trim()
                If nm <> "" Then webSet.Add(nm)
            Next

            Dim extra As New List(Of String())
            ' LastError is cleared first so that a message left from an earlier failure is not
            ' mistaken for a failure of this read.
            LastError = ""
            Dim localDt = GetMasterList(thak)
            ' If the local list could not be read, its local-only names cannot be saved, so the
            ' method stops before the delete that would lose them.
            If LastError <> "" Then Return False
            For Each drL As DataRow In localDt.Rows
                Dim nm = Convert.ToString(drL("영역명")).Trim()
                ' Local names are compared trimmed but not stripped, so a local name that differs
                ' from a web name only by a marker is kept as an extra.
                If nm = "" OrElse webSet.Contains(nm) Then Continue For
                extra.Add({Convert.ToString(drL("부호")), nm, Convert.ToString(drL("시수")), Convert.ToString(drL("비고"))})
            Next

            ' The delete and all inserts share one transaction. If any command throws, the
            ' transaction is disposed without Commit, the grade's old rows stay, and the outer
            ' Catch returns False.
            Using conn = LanleNixDb.GetConnection()
                Using tx = conn.BeginTransaction()
                    Using cmd As New SQLite.SQLiteCommand("DELETE FROM 관련영역 WHERE 학년=@h", conn, tx)
                        cmd.Parameters.AddWithValue("@h", thak)
                        cmd.ExecuteNonQuery()
                    End Using
                    ' 순번 is renumbered from 1 in insert order: web rows first, then local extras.
                    ' Example: web A,B and local B,C give A=1, B=2, C=3, and B takes its 부호 and 시수
                    ' from the web row.
                    Dim seq = 0
                    Dim ins As Action(Of String, String, String, String) =
                    Sub(부호, 영역, 시수, 비고)
                        seq += 1
                        Using c As New SQLite.SQLiteCommand("INSERT INTO 관련영역(학년,순번,부호,영역명,시수,비고) VALUES(@h,@s,@b,@n,@si,@bi)", conn, tx)
                            c.Parameters.AddWithValue("@h", thak)
                            c.Parameters.AddWithValue("@s", seq)
                            c.Parameters.AddWithValue("@b", 부호)
                            c.Parameters.AddWithValue("@n", 영역)
                            c.Parameters.AddWithValue("@si", 시수)
                            c.Parameters.AddWithValue("@bi", 비고)
                            c.ExecuteNonQuery()
                        End Using
                    End Sub
                    For Each rr In webRows
                        Dim nm = (If(rr.ContainsKey("영역명"), rr("영역명"), "")).Trim()
                        ' Web rows with a blank name are dropped, and a missing 부호, 시수 or 비고 key
                        ' is written as "".
                        If nm = "" Then Continue For
                        ins(If(rr.ContainsKey("부호"), rr("부호"), ""), nm,
                        If(rr.ContainsKey("시수"), rr("시수"), ""),
                        If(rr.ContainsKey("비고"), rr("비고"), ""))
                    Next
                    For Each e In extra
                        ins(e(0), e(1), e(2), e(3))
                    Next
                    tx.Commit()
                End Using
            End Using

            ' 부가 효과는 실패해도 본작업을 깨뜨리지 않음
            Try : InvalidateChasiCache() : Catch : End Try
            ' The flag is written only after the commit. If writing it fails, the method still
            ' returns True and the merge runs again on the next call.
            Try : LanleNixDb.SetSetting("관련영역웹당김_" & thak & "_" & AppSettings.gYear, "1") : Catch : End Try
            Return True
        Catch
            Return False
        End Try
    End Function

    '2.관련영역 매핑
    Public Function GetMappedCount(thak As Integer, 영역명 As String, Optional 연도 As String = "") As Integer

        ' A null or empty name returns 0 without querying.
        If String.IsNullOrEmpty(영역명) Then Return 0
        If 연도 = "" Then 연도 = AppSettings.gYear

        Try
            Using conn As SQLite.SQLiteConnection = LanleNixDb.GetConnection()

                ' Matches the name exactly in any of the three columns, with no stripping.
                ' COUNT(*) counts rows, so a row naming the area in two columns counts once.
                Dim sql = "SELECT COUNT(*) FROM 교육과정 WHERE 학년=@h AND 연도=@y " &
                            "AND (관련영역1=@n OR 관련영역2=@n OR 관련영역3=@n)"

                Using cmd = New SQLite.SQLiteCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@h", thak)
                    cmd.Parameters.AddWithValue("@y", 연도)
                    cmd.Parameters.AddWithValue("@n", 영역명)

                    Dim result = cmd.ExecuteScalar()
                    If result Is Nothing OrElse result Is DBNull.Value Then Return 0
                    Return Convert.ToInt32(result)
                End Using
            End Using
        Catch
            ' Any failure returns 0, which callers cannot tell apart from "not mapped".
            Return 0
        End Try

    End Function

    Public Function GetAllMappedCountsUnified(thak As Integer, Optional 연도 As String = "") As Dictionary(Of String, MappedCount)

        Dim result As New Dictionary(Of String, MappedCount)(StringComparer.Ordinal)
        If 연도 = "" Then 연도 = AppSettings.gYear
        ' Grades outside 1–6 return an empty dictionary. A year left empty falls back to
        ' AppSettings.gYear.
        If thak < 1 OrElse thak > 6 Then Return result

        ' 날짜의 월로 학기를 나누는 SQL CASE 식
        Dim semCase = "CASE WHEN substr(날짜,6,2) IN ('03','04','05','06','07') THEN '1학기' ELSE '2학기' END"

        ' 1. 차시 데이터 매핑
        Try
            ' 해당 학년의 모든 학기 데이터를 가져옵니다.
            Dim dtRes = DevExpress.WindowsMailClient.Win.Modules.CurriculumSeedBuilder.GetCurri2ChasiRows(thak, "전체", "", 연도)

            ' Each non-blank area column adds 1, so a row that names the same area in two columns
            ' counts twice. The key is the StripBuho form, or the raw value if stripping leaves
            ' nothing.
            If dtRes IsNot Nothing Then
                For Each row As DataRow In dtRes.Rows
                    Dim sem As String = If(row("학기") Is DBNull.Value, "", row("학기").ToString().Trim())
                    Dim areaCols = {"관련영역1", "관련영역2", "관련영역3"}
                    For Each col In areaCols
                        Dim areaVal As String = If(row(col) Is DBNull.Value, "", row(col).ToString().Trim())
                        If areaVal = "" Then Continue For
                        Dim k As String = StripBuho(areaVal)
                        Dim key As String = If(k <> "", k, areaVal)

                        If Not result.ContainsKey(key) Then result(key) = New MappedCount()
                        ' Any semester text other than exactly "1학기", including blank, is counted
                        ' as 2학기.
                        If sem = "1학기" Then result(key).Sem1 += 1 Else result(key).Sem2 += 1
                    Next
                Next
            End If
        Catch
        End Try

        ' 2. 학년행사/고정 데이터 매핑 (GROUP BY)
        Dim sql = "SELECT 영역, 학기, COUNT(*) AS cnt FROM (" & vbCrLf &
"  SELECT " & semCase & " AS 학기, 관련영역1 AS 영역 FROM 학년행사     WHERE 학년=@h AND TRIM(COALESCE(관련영역1,''))<>''" & vbCrLf &
"  UNION ALL" & vbCrLf &
"  SELECT " & semCase & ", 관련영역2 FROM 학년행사     WHERE 학년=@h AND TRIM(COALESCE(관련영역2,''))<>''" & vbCrLf &
"  UNION ALL" & vbCrLf &
"  SELECT " & semCase & ", 관련영역3 FROM 학년행사     WHERE 학년=@h AND TRIM(COALESCE(관련영역3,''))<>''" & vbCrLf &
"  UNION ALL" & vbCrLf &
"  SELECT 학기, 관련영역1 FROM 교과고정시간     WHERE 학년=@h AND 연도=@y AND TRIM(COALESCE(관련영역1,''))<>''" & vbCrLf &
"  UNION ALL" & vbCrLf &
"  SELECT 학기, 관련영역2 FROM 교과고정시간     WHERE 학년=@h AND 연도=@y AND TRIM(COALESCE(관련영역2,''))<>''" & vbCrLf &
"  UNION ALL" & vbCrLf &
"  SELECT 학기, 관련영역3 FROM 교과고정시간     WHERE 학년=@h AND 연도=@y AND TRIM(COALESCE(관련영역3,''))<>''" & vbCrLf &
") GROUP BY 영역, 학기"

        ' Errors in either phase are swallowed, so a failure here still returns the counts
        ' gathered from the lesson rows.
        Try
            Using conn As SQLite.SQLiteConnection = LanleNixDb.GetConnection()
                Using cmd = New SQLite.SQLiteCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@h", thak)
                    cmd.Parameters.AddWithValue("@y", 연도)
                    Using rdr = cmd.ExecuteReader()
                        While rdr.Read()
                            Dim area As String = If(rdr.IsDBNull(0), "", rdr.GetValue(0).ToString())
                            Dim sem As String = If(rdr.IsDBNull(1), "", rdr.GetValue(1).ToString())
                            Dim cnt As Integer = If(rdr.IsDBNull(2), 0, Convert.ToInt32(rdr.GetValue(2)))
                            If area = "" Then Continue While

                            ' Raw spellings that share a stripped form merge into one key, and
                            ' their counts are added.
                            Dim stripped As String = StripBuho(area)
                            Dim key As String = If(stripped <> "", stripped, area)

                            If Not result.ContainsKey(key) Then result(key) = New MappedCount()

                            If sem = "1학기" Then result(key).Sem1 += cnt Else result(key).Sem2 += cnt
                        End While
                    End Using
                End Using
            End Using
        Catch
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Item1 is the semester and Items 2–4 are the three area slots. The keying and semester rules
    ''' match GetAllMappedCountsUnified, so these in-memory counts line up with its keys. Example:
    ''' ("1학기","A","A","") gives A.Sem1 = 2.
    ''' </summary>
    Public Function CountAreasFromValues(items As IEnumerable(Of Tuple(Of String, String, String, String))) As Dictionary(Of String, MappedCount)

        Dim result As New Dictionary(Of String, MappedCount)(StringComparer.Ordinal)
        If items Is Nothing Then Return result

        For Each itemt In items
            Dim 학기 As String = If(itemt.Item1, "").Trim()
            Dim vals = {itemt.Item2, itemt.Item3, itemt.Item4}

            For Each vRaw In vals
                Dim v As String = If(vRaw, "").Trim()
                If v = "" Then Continue For

                Dim stripped As String = StripBuho(v)
                Dim key As String = If(stripped <> "", stripped, v)

                If Not result.ContainsKey(key) Then result(key) = New MappedCount()

                If 학기 = "1학기" Then
                    result(key).Sem1 += 1
                Else
                    result(key).Sem2 += 1
                End If
            Next
        Next

        Return result
    End Function

    ''' <summary>
    ''' Every row has the same 19 columns, so rows from both sources sit in one grid. Fields a
    ''' source does not supply are set to "".
    ''' </summary>
    Public Function GetAllCurriculumUnified(thak As Integer, 학기필터 As String, 교과코드필터 As String, Optional 연도 As String = "") As DataTable
        If 연도 = "" Then 연도 = AppSettings.gYear
        Dim result As New DataTable
        result.Columns.Add("id", GetType(Integer))
        result.Columns.Add("출처", GetType(String))
        result.Columns.Add("학기", GetType(String))
        result.Columns.Add("날짜", GetType(String))
        result.Columns.Add("교과명", GetType(String))
        result.Columns.Add("단원명", GetType(String))
        result.Columns.Add("차시", GetType(String))
        result.Columns.Add("학습주제", GetType(String))
        result.Columns.Add("관련영역1", GetType(String))
        result.Columns.Add("관련영역2", GetType(String))
        result.Columns.Add("관련영역3", GetType(String))
        result.Columns.Add("시수", GetType(String))
        result.Columns.Add("핵심역량", GetType(String))
        result.Columns.Add("활동내용", GetType(String))
        result.Columns.Add("순번정렬", GetType(Integer))
        result.Columns.Add("교과코드", GetType(String))
        result.Columns.Add("대단원", GetType(String))
        result.Columns.Add("쪽수", GetType(String))
        result.Columns.Add("비고", GetType(String))

        LastError = ""
        Try
            Using conn As SQLite.SQLiteConnection = LanleNixDb.GetConnection()

                ' Grade events carry no subject code, so they are included only when no specific
                ' subject is selected.
                If 교과코드필터 = "" OrElse 교과코드필터 = "전과목" Then
                    Dim semCase = "CASE WHEN substr(날짜,6,2) IN ('03','04','05','06','07') THEN '1학기' ELSE '2학기' END"

                    Dim hangi = ""
                    ' An empty filter or "전체" means no semester filter. Otherwise the filter is
                    ' compared with the computed label, so only "1학기" or "2학기" can match.
                    If 학기필터 <> "" AndAlso 학기필터 <> "전체" Then
                        hangi = " AND " & semCase & "=@hk"
                    End If

                    ' Grade events are filtered by grade only, not by year.
                    Dim sql = "SELECT id, 순번, 날짜, 행사명, 적용과목, 영역, 학습주제, " &
                              "관련영역1, 관련영역2, 관련영역3, 차시, " & semCase & " AS 학기 " &
                              "FROM 학년행사 WHERE 학년=@h" & hangi & " ORDER BY 날짜, 순번"

                    Using cmd = New SQLite.SQLiteCommand(sql, conn)
                        cmd.Parameters.AddWithValue("@h", thak)
                        If hangi <> "" Then cmd.Parameters.AddWithValue("@hk", 학기필터)

                        Using rdr = cmd.ExecuteReader()
                            While rdr.Read()
                                Dim r = result.NewRow()
                                ' A NULL id becomes 0, so rows without an id all share that value.
                                r("id") = If(rdr("id") Is DBNull.Value, 0, Convert.ToInt32(rdr("id")))
                                r("출처") = "학년행사"
                                r("학기") = SafeStr(rdr, "학기")
                                r("날짜") = ShortDate(SafeStr(rdr, "날짜"))
                                r("교과명") = SafeStr(rdr, "적용과목")
                                ' The event name goes into the 단원명 column, where SearchRowMatches
                                ' looks for keywords.
                                r("단원명") = SafeStr(rdr, "행사명")
                                r("차시") = SafeStr(rdr, "차시")
                                r("학습주제") = SafeStr(rdr, "학습주제")
                                r("관련영역1") = SafeStr(rdr, "관련영역1")
                                r("관련영역2") = SafeStr(rdr, "관련영역2")
                                r("관련영역3") = SafeStr(rdr, "관련영역3")
                                r("시수") = ""
                                r("핵심역량") = ""
                                r("활동내용") = ""
                                ' A 순번 that is not a number sorts as 0.
                                Dim ordv = 0 : Integer.TryParse(SafeStr(rdr, "순번"), ordv)
                                r("순번정렬") = ordv
                                r("교과코드") = ""
                                r("대단원") = ""
                                r("쪽수") = ""
                                r("비고") = ""
                                result.Rows.Add(r)
                            End While
                        End Using
                    End Using
                End If

                Dim 과목Where = ""
                If 교과코드필터 <> "" AndAlso 교과코드필터 <> "전과목" Then
                    과목Where = " AND 과목코드=@cd"
                End If

                ' For fixed-time rows this method derives the semester from the date, while
                ' GetAllMappedCountsUnified reads the stored 학기 column of the same table.
                Dim gojeong_semCase = "CASE WHEN substr(날짜,6,2) IN ('03','04','05','06','07') THEN '1학기' ELSE '2학기' END"
                Dim gojeong_hangi = ""
                If 학기필터 <> "" AndAlso 학기필터 <> "전체" Then
                    gojeong_hangi = " AND " & gojeong_semCase & "=@hk"
                End If

                Dim sql2 = "SELECT id, 순번, 날짜, 과목, 과목코드, 단원명, 차시, 학습내용, " &
                           "관련영역1, 관련영역2, 관련영역3, " & gojeong_semCase & " AS 학기 " &
                           "FROM 교과고정시간 WHERE 학년=@h AND 연도=@y" & 과목Where & gojeong_hangi &
                           " ORDER BY 날짜, 순번"

                Using cmd = New SQLite.SQLiteCommand(sql2, conn)
                    cmd.Parameters.AddWithValue("@h", thak)
                    cmd.Parameters.AddWithValue("@y", 연도)
                    If 과목Where <> "" Then cmd.Parameters.AddWithValue("@cd", 교과코드필터)
                    If gojeong_hangi <> "" Then cmd.Parameters.AddWithValue("@hk", 학기필터)

                    Using rdr = cmd.ExecuteReader()
                        While rdr.Read()
                            Dim r = result.NewRow()
                            r("id") = If(rdr("id") Is DBNull.Value, 0, Convert.ToInt32(rdr("id")))
                            r("출처") = "고정"
                            r("학기") = SafeStr(rdr, "학기")
                            r("날짜") = ShortDate(SafeStr(rdr, "날짜"))
                            r("교과명") = SafeStr(rdr, "과목")
                            r("단원명") = SafeStr(rdr, "단원명")
                            r("차시") = SafeStr(rdr, "차시")
                            r("학습주제") = SafeStr(rdr, "학습내용")
                            r("관련영역1") = SafeStr(rdr, "관련영역1")
                            r("관련영역2") = SafeStr(rdr, "관련영역2")
                            r("관련영역3") = SafeStr(rdr, "관련영역3")
                            r("시수") = ""
                            r("핵심역량") = ""
                            r("활동내용") = ""
                            Dim ordv = 0 : Integer.TryParse(SafeStr(rdr, "순번"), ordv)
                            r("순번정렬") = ordv
                            r("교과코드") = ""
                            r("대단원") = ""
                            r("쪽수") = ""
                            r("비고") = ""
                            result.Rows.Add(r)
                        End While
                    End Using
                End Using

            End Using
        Catch ex As Exception
            LastError = ex.Message
        End Try

        Return result
    End Function

    ''' <summary>
    ''' "2024-03-05" becomes "3.05": the month loses its leading zero and the day keeps its own.
    ''' Strings shorter than 10 characters, or with a month that is not a number, come back
    ''' unchanged.
    ''' </summary>
    Private Function ShortDate(s As String) As String
        If String.IsNullOrEmpty(s) Then Return ""
        If s.Length >= 10 Then
            Try
                Dim mmStr = s.Substring(5, 2)
                Dim ddStr = s.Substring(8, 2)
                Dim mm As Integer
                If Integer.TryParse(mmStr, mm) Then Return (mm).ToString() & "." & ddStr
            Catch : End Try
        End If
        Return s
    End Function

End Module

End Namespace
