' Two independent helpers live here: GhostFix rewrites each class's annual timetable for the
' current 학년도, and NeisMealApi looks up a school code and one day's meal from the NEIS open API.
' GhostFix builds an allowed-name set per grade, then walks grades 1–6 and classes 1–9, editing
' the stored timetable JSON as text. It takes one database backup before the first write and
' writes nothing if that backup fails. NeisMealApi resolves a region name to an office code and a
' school name to a school code. It caches the school code in both the registry and the database
' settings, and every network call swallows failures and returns an empty result.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Services

    ''' <summary>
    ''' 유령과목 제거 (ghostfix) — 이 학년도 연간시간표에서 지금 편제에 없는 과목이나
    ''' 옛 한자리 표기를 찾아 고친다(옛 표기는 이 학교 표기로 접고, 편제 밖은 지운다).
    ''' 백업: 첫 저장 전 한 번(0내자료\DB백업).
    ''' </summary>
    Public NotInheritable Class GhostFix

        ''' <summary>
        ''' A private constructor with only Shared members means the class is never instantiated and
        ''' is used through Run.
        ''' </summary>
        Private Sub New()
        End Sub

        ' ── 요일 칸 키 ──
        Private Shared ReadOnly dayKeys As String() = {"mon", "tue", "wed", "thu", "fri", "sat"}

        ''' <summary>ghostfix 본편. 보고서를 로그 파일과 콘솔에 쓴다.</summary>
        Public Shared Sub Run()
            ' The whole report is built in memory and written only once, at the end of Run.
            Dim log As New StringBuilder()
            log.AppendLine($"=== ghostfix {DateTime.Now:yyyy-MM-dd HH:mm:ss} · {AppSettings.gSchool} {AppSettings.gYear} ===")

            Try
                ' Initialization happens only when no path is set yet, and an exception here is
                ' ignored, so the loop still runs.
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
            Catch
            End Try

            ' These counters span every grade and class, and the final summary line reads them.
            Dim 학년도 As String = AppSettings.gYear
            Dim 백업했나 As Boolean = False
            Dim 백업실패 As Boolean = False
            Dim 접어집계 As Integer = 0
            Dim 지워집계 As Integer = 0

            ' Grades 1–6 and classes 1–9 are fixed ranges; a class with no stored data is skipped
            ' rather than treated as an error.
            For g As Integer = 1 To 6
                ' ── 이 학년의 편제 = 과목명표(갱신판) 이름들 → 두벌 이름(한자리·두자리) ──
                Dim 편제 As HashSet(Of String) = 편제집합(g)

                For k As Integer = 1 To 9
                    Dim 묶음 As String = ""
                    ' A failed read leaves the string empty, and anything shorter than 20
                    ' characters counts as no timetable.
                    Try : 묶음 = EasyEduDb.Get연간시간표2(g, k, "연간", 학년도) : Catch : End Try
                    If 묶음 Is Nothing OrElse 묶음.Length < 20 Then Continue For

                    Dim 접음수 As Integer = 0
                    Dim 지움수 As Integer = 0
                    Dim 보기적 As String = ""
                    ' The callback counts each fix: a non-empty new name is a fold to the school's
                    ' spelling, and an empty one is a deletion. Only the first fix is kept as the
                    ' sample shown in the log line.
                    Dim 새묶음 As String = 주칸고치기(묶음, 편제,
                        Sub(옛, 새)
                            If 새 <> "" Then
                                접음수 += 1
                            Else
                                지움수 += 1
                            End If
                            If 보기적 = "" Then
                                보기적 = $"[{옛}]→[{If(새 = "", "빈칸", 새)}]"
                            End If
                        End Sub)

                    ' A class with nothing to fix is neither written nor logged, and it never
                    ' triggers the backup.
                    If 접음수 + 지움수 = 0 Then Continue For

                    ' ── 처음 쓰기 전에 한 번 백업 ──
                    If Not 백업했나 Then
                        ' The flag is set even when the backup fails, so a run tries the backup
                        ' once, and always before the first update. BackupDatabase gives "" when
                        ' it made no copy; then no class is written.
                        Try : 백업실패 = EasyEduDb.BackupDatabase() = "" : Catch : 백업실패 = True : End Try
                        백업했나 = True
                        ' 백업했나 stays True after one attempt, so a failed backup is logged only
                        ' once.
                        log.AppendLine(If(백업실패, "DB 백업 실패 — 연간시간표를 고치지 않음", "DB 백업 완료(0내자료\DB백업)"))
                    End If
                    ' Once 백업실패 is set it never clears, so every later class is skipped as well.
                    If 백업실패 Then Continue For

                    ' The entire rewritten bundle replaces the stored one, including text outside
                    ' "weeks" that was copied through unchanged.
                    EasyEduDb.Update연간시간표2데이터(g, k, "연간", 학년도, 새묶음)
                    접어집계 += 접음수
                    지워집계 += 지움수
                    ' Counts are added to the totals only after the write call returns, so a class
                    ' whose write throws is never counted.
                    log.AppendLine($"  {g}학년 {k}반: 옛 표기 접음 {접음수}칸 · 편제 밖 지움 {지움수}칸  {보기적}")
                Next
            Next

            log.AppendLine()
            ' Backup failure takes priority over "nothing to fix", which takes priority over the
            ' totals line.
            log.AppendLine(If(백업실패, "=== 멈춤 — DB 백업 실패 ===", If(접어집계 + 지워집계 = 0,
                "=== 고칠 것 없음 ===",
                $"=== 완료 — 접음 {접어집계}칸 · 지움 {지워집계}칸 ===")))

            ' 로그 파일과 콘솔(명령창 실행일 때 보인다)
            Try
                ' The log is overwritten on each run and written as UTF-8 with a BOM. A write
                ' failure is ignored, and the console still gets the report.
                File.WriteAllText(Path.Combine(Application.StartupPath, "ghostfix.log"),
                                  log.ToString(), New UTF8Encoding(True))
            Catch
            End Try
            Console.WriteLine(log.ToString())
        End Sub

        ''' <summary>이 학년의 편제(지금 편성된 과목들)를 두벌 이름 집합으로 — 과목명표(갱신판) 기준</summary>
        Private Shared Function 편제집합(g As Integer) As HashSet(Of String)
            ' The set holds codes rather than subject names: each name's code plus its
            ' two-character form from 모드코드, when that is non-empty.
            Dim S As New HashSet(Of String)
            Try
                Dim 후보() As String = SubjectCatalog.적용과목목록(g, False, True)
                For Each nm As String In 후보
                    Dim code As String = SubjectCatalog.NameToCode(nm)
                    ' A name that NameToCode cannot map adds nothing. A throw anywhere in this
                    ' block leaves only the fixed entries added below.
                    If code = "" Then Continue For
                    S.Add(code)                                        ' 한자리(원문 표기)
                    Dim alt As String = ChangcheRule.모드코드(code)
                    If alt <> "" Then S.Add(alt)                       ' 두자리
                Next
            Catch
            End Try
            ' For grades 1 and 2, four extra codes are always allowed; "학" and "행" are allowed in
            ' every grade.
            If g <= 2 Then
                S.Add("통") : S.Add("바") : S.Add("슬") : S.Add("즐")      ' 1·2학년 전용
            End If
            S.Add("학") : S.Add("행")                                  ' 언제나 허용
            Return S
        End Function

        ''' <summary>연간 묶음 안의 주칸을 하나씩 돈다. onFix(옛,새) — 고친 칸마다 부른다.</summary>
        Private Shared Function 주칸고치기(json As String, allowed As HashSet(Of String),
                                    onFix As Action(Of String, String)) As String
            ' This is a text scanner, not a JSON parser: everything outside the week objects is
            ' copied verbatim, so the output differs only in rewritten day values.
            Dim sb As New StringBuilder(json.Length)
            Dim i As Integer = json.IndexOf("""weeks"":[", StringComparison.Ordinal)
            ' Without a "weeks":[ marker, found by ordinal match, the input is returned unchanged
            ' and no callback fires.
            If i < 0 Then Return json
            ' i now points just past the '[' that opens the weeks array.
            i = json.IndexOf("["c, i) + 1
            sb.Append(json, 0, i)

            While i < json.Length
                Dim p As Integer = i
                ' Only spaces, commas, CR and LF are skipped between week objects; any other
                ' character ends the scan.
                While p < json.Length AndAlso (json(p) = " "c OrElse json(p) = ","c OrElse json(p) = ControlChars.Cr OrElse json(p) = ControlChars.Lf)
                    p += 1
                End While
                ' The closing ']' of the array (or any non-object) stops the loop, and the rest of
                ' the string is appended at the end unchanged.
                If p >= json.Length OrElse json(p) <> "{"c Then Exit While
                Dim e As Integer = 브레이스짝(json, p)
                ' An object with no matching brace also stops the scan, leaving that text
                ' untouched.
                If e < 0 Then Exit While
                ' The separators between the previous object and this one are kept exactly as they
                ' were.
                sb.Append(json, i, p - i)
                Dim wk As String = json.Substring(p, e - p + 1)
                sb.Append(주하나고치기(wk, allowed, onFix))
                i = e + 1
            End While
            sb.Append(json, i, json.Length - i)
            Return sb.ToString()
        End Function

        ''' <summary>주칸 한 칸 — 요일 칸마다 없는/옛 과목 이름을 고친다(tags의 휴일·방학 칸은 건너뛴다)</summary>
        Private Shared Function 주하나고치기(wk As String, allowed As HashSet(Of String),
                                      onFix As Action(Of String, String)) As String
            ' The "tags" object is located so that its day arrays can be read as per-slot markers,
            ' aligned by index with the timetable slots.
            Dim t0 As Integer = wk.IndexOf("""tags"":{", StringComparison.Ordinal)
            Dim fmt As String = ""
            If t0 >= 0 Then
                Dim f As Integer = wk.IndexOf("{"c, t0)
                Dim r As Integer = 브레이스짝(wk, f)
                If r > f Then fmt = wk.Substring(f, r - f + 1)
            End If

            ' Only the text before "tags" is edited, so day arrays inside tags are never
            ' rewritten. With no tags, the whole week is the editable head.
            Dim cut As Integer = If(t0 >= 0, t0, wk.Length)
            Dim head As String = wk.Substring(0, cut)

            For Each key As String In dayKeys
                Dim pfx As String = """" & key & """:["
                Dim ki As Integer = head.IndexOf(pfx, StringComparison.Ordinal)
                If ki < 0 Then Continue For
                Dim vs As Integer = ki + pfx.Length
                ' The first ']' after the key closes the day array, which only works because day
                ' arrays hold flat values.
                Dim vc As Integer = head.IndexOf("]"c, vs)
                If vc < 0 Then Continue For

                Dim 부칸() As String = If(fmt = "", Nothing, 배열값(fmt, key))
                ' Splitting on commas keeps null entries in place, so index j lines up with the
                ' same index in 부칸.
                Dim 값() As String = head.Substring(vs, vc - vs).Split(","c)
                Dim 고쳤나 As Boolean = False

                For j As Integer = 0 To 값.Length - 1
                    Dim raw As String = 값(j).Trim()
                    ' Unquoted entries such as null are left as they are.
                    If Not raw.StartsWith("""") Then Continue For       ' null 칸은 그대로
                    Dim nm As String = raw.Trim(""""c)
                    ' Only one-character names are candidates; two-character names are already in
                    ' the school's spelling.
                    If nm.Length <> 1 Then Continue For                 ' 두자리 표기는 그대로

                    ' ── tags 따라가기: holiday/vacation 칸이면 그 자리는 건드리지 않는다 ──
                    Dim 부 As String = ""
                    ' 배열값 strips quotes but leaves the bare word null, so "null" here means the
                    ' slot has no tag.
                    If 부칸 IsNot Nothing AndAlso j < 부칸.Length AndAlso 부칸(j) <> "null" Then 부 = 부칸(j)
                    If 부 = "holiday" OrElse 부 = "vacation" Then Continue For

                    Dim 새 As String = Nothing
                    ' Folding is tested before membership. If 모드코드 maps a one-character name to a
                    ' different non-empty value, that value replaces it even when the old name is
                    ' allowed.
                    Dim 모 As String = ChangcheRule.모드코드(nm)
                    If 모 <> "" AndAlso 모 <> nm Then
                        새 = 모                                         ' 옛 표기 → 이 학교 표기
                    ElseIf Not allowed.Contains(nm) Then
                        새 = ""                                         ' 편제 밖 → 지운다(빈칸)
                    End If
                    ' Nothing means keep the slot. An empty string writes "", an empty quoted
                    ' value, not null.
                    If 새 Is Nothing Then Continue For

                    값(j) = """" & 새 & """"
                    고쳤나 = True
                    onFix(nm, 새)
                Next
                ' The day array is spliced back into head. Each later key is searched again in the
                ' updated head, so earlier length changes do not shift its offsets.
                If 고쳤나 Then head = head.Substring(0, vs) & String.Join(",", 값) & head.Substring(vc)
            Next

            ' The tags section and the rest of the week object are appended unchanged.
            Return head & wk.Substring(cut)
        End Function

        ''' <summary>문자열에서 start의 {와 짝을 이루는 }의 위치(인용 따옴표 안은 건너뛴다). 없으면 -1</summary>
        Private Shared Function 브레이스짝(s As String, start As Integer) As Integer
            ' 깊이 counts nesting. For "{a:{}}" starting at 0, depth goes 1, 2, 1, 0, and the result
            ' is 5.
            Dim 깊이 As Integer = 0
            Dim 인용 As Boolean = False
            For i As Integer = start To s.Length - 1
                Dim ch As Char = s(i)
                If 인용 Then
                    ' Inside a quoted string, a backslash skips the next character, so an escaped
                    ' quote does not end the string.
                    If ch = "\"c Then
                        i += 1
                    ElseIf ch = """"c Then
                        인용 = False
                    End If
                Else
                    ' Braces inside quoted strings are never counted, because 인용 is checked first
                    ' on every later character.
                    If ch = """"c Then 인용 = True
                    If ch = "{"c Then
                        깊이 += 1
                    ElseIf ch = "}"c Then
                        깊이 -= 1
                        If 깊이 = 0 Then Return i
                    End If
                End If
            Next
            ' -1 means the braces never balanced before the end of the string.
            Return -1
        End Function

        ''' <summary>key의 배열값들을 쉼표로 나눠 따옴표·빈칸을 걷어낸다(null 칸 자리가 밀리지 않도록). 없으면 Nothing</summary>
        Private Shared Function 배열값(src As String, key As String) As String()
            Dim pfx As String = """" & key & """:["
            Dim ki As Integer = src.IndexOf(pfx, StringComparison.Ordinal)
            If ki < 0 Then Return Nothing
            Dim vs As Integer = ki + pfx.Length
            Dim vc As Integer = src.IndexOf("]"c, vs)
            If vc < 0 Then Return Nothing
            ' Splitting on commas keeps one entry per slot, so the indexes match those of the
            ' timetable day array.
            Dim 값() As String = src.Substring(vs, vc - vs).Split(","c)
            Dim r(값.Length - 1) As String
            For j As Integer = 0 To 값.Length - 1
                ' Entries are trimmed of whitespace, then quotes, then whitespace again: `
                ' "holiday" ` becomes holiday, and null stays null.
                r(j) = 값(j).Trim().Trim(""""c).Trim()
            Next
            Return r
        End Function

    End Class

    ''' <summary>
    ''' 나이스(NEIS) 학교정보·급식 — 공공 오픈API + 로컬 캐시.
    ''' 인증키 없이 호출한다. 실패하면 조용히 빈값.
    ''' </summary>
    Public Module NeisMealApi

        ''' <summary>
        ''' WebClient has no timeout property, so the request it creates is given a 6000 ms timeout.
        ''' </summary>
        Private Class TimedWebClient
            Inherits WebClient
            Protected Overrides Function GetWebRequest(address As Uri) As WebRequest
                Dim req = MyBase.GetWebRequest(address)
                If req IsNot Nothing Then req.Timeout = 6000      ' 6초 제한
                Return req
            End Function
        End Class

        ''' <summary>시도명 → 나이스 시도교육청코드(17곳). '경상남도'·'경상남' 둘 다 잡는다.</summary>
        Public Function 교육청코드(시도 As String) As String
            ' Suffixes are removed longest-first, so "강원특별자치도" becomes "강원" before the bare "도"
            ' rule runs. Every remaining "도" is then removed, so "경상남도" becomes "경상남".
            Dim 약칭 = If(시도, "").Trim().Replace("특별시", "").Replace("광역시", "").Replace("특별자치시", "").Replace("특별자치도", "").Replace("도", "")
            Select Case 약칭
                Case "서울" : Return "B10"
                Case "부산" : Return "C10"
                Case "대구" : Return "D10"
                Case "인천" : Return "E10"
                Case "광주" : Return "F10"
                Case "대전" : Return "G10"
                Case "울산" : Return "H10"
                Case "세종" : Return "I10"
                Case "경기" : Return "J10"
                Case "강원" : Return "K10"
                Case "충북", "충청북" : Return "M10"
                Case "충남", "충청남" : Return "N10"
                Case "전북", "전라북" : Return "P10"
                Case "전남", "전라남" : Return "Q10"
                Case "경북", "경상북" : Return "R10"
                Case "경남", "경상남" : Return "S10"
                Case "제주" : Return "T10"
            End Select
            ' An unrecognised region yields "", and every caller treats that as a reason to skip
            ' the request.
            Return ""
        End Function

        Private Function GetJson(url As String) As JsonDocument
            ' TLS 1.2 is OR-ed into the process-wide setting, so this affects every later
            ' connection in the process.
            ServicePointManager.SecurityProtocol = ServicePointManager.SecurityProtocol Or
                SecurityProtocolType.Tls12
            Using wc As New TimedWebClient()
                ' The request skips the system proxy.
                wc.Proxy = Nothing
                wc.Encoding = Encoding.UTF8
                ' Network and parse errors are not caught here; each public caller catches them
                ' and returns its empty value.
                Dim txt = wc.DownloadString(url)
                Return JsonDocument.Parse(txt)
            End Using
        End Function

        ' 나이스 응답: {"svcName":[ {"head":[...]}, {"row":[ {행}, ... ]} ]}
        Private Function RowList(doc As JsonDocument, svc As String) As List(Of JsonElement)
            Dim 결 As New List(Of JsonElement)()
            Try
                Dim 본문 As JsonElement
                ' Nothing, as opposed to an empty list, signals that the service key itself is
                ' absent or not an array.
                If Not doc.RootElement.TryGetProperty(svc, 본문) OrElse 본문.ValueKind <> JsonValueKind.Array Then Return Nothing
                For Each 묶음 In 본문.EnumerateArray()
                    Dim r As JsonElement
                    If 묶음.ValueKind = JsonValueKind.Object AndAlso 묶음.TryGetProperty("row", r) AndAlso r.ValueKind = JsonValueKind.Array Then
                        For Each 행 In r.EnumerateArray()
                            결.Add(행)
                        Next
                    End If
                Next
            Catch
                Return Nothing
            End Try
            Return 결
        End Function

        ''' <summary>
        ''' A missing property or a non-string value both yield "", so callers never see Nothing.
        ''' </summary>
        Private Function S(el As JsonElement, name As String) As String
            Dim v As JsonElement
            If el.TryGetProperty(name, v) AndAlso v.ValueKind = JsonValueKind.String Then Return If(v.GetString(), "")
            Return ""
        End Function

        ''' <summary>학교명 → 행정표준코드. 캐시(레지스트리·DB)를 먼저 보고, 없으면 오픈API로 찾아 저장.</summary>
        Public Function 학교코드(Optional 시도 As String = Nothing, Optional 학교명 As String = Nothing) As String
            ' Explicit arguments override the app settings; an empty school name ends the lookup
            ' at once.
            Dim ctry = If(시도, If(AppSettings.gCity, "")).Trim()
            Dim name = If(학교명, If(AppSettings.gSchool, "")).Trim()
            If name = "" Then Return ""
            Dim envCode = If(System.Environment.GetEnvironmentVariable("EASYEDU_NEIS_CODE"), "").Trim()
            ' The environment value is returned as is, without checking the name or saving it to
            ' the caches.
            If envCode <> "" Then Return envCode     ' 환경변수 우선
            ' 같은 학교명일 때만 캐시를 되돌린다(학교를 바꿨으면 새로 조회)
            Try
                ' The registry is consulted first, then the database. Each cached code is used
                ' only when its stored school name matches.
                Dim c1 = Convert.ToString(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\" & 레지경로, "NeisSchoolCode", ""))
                Dim n1 = Convert.ToString(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\" & 레지경로, "NeisSchoolName", ""))
                If c1 <> "" AndAlso 같은학교(n1, name) Then Return c1
            Catch
            End Try
            Try
                Dim c2 = EasyEduDb.GetSetting("NEIS_학교코드", "")
                Dim n2 = EasyEduDb.GetSetting("NEIS_학교명", "")
                If c2 <> "" AndAlso 같은학교(n2, name) Then Return c2
            Catch
            End Try
            Dim found = 학교코드조회(ctry, name)
            ' Only a code that was actually found is saved, so a failed lookup leaves the old
            ' caches as they were.
            If found <> "" Then 학교코드저장(found, name)
            Return found
        End Function

        ' 학교명 비교 — 빈칸과 '초등학교'를 빼고 견준다
        Private Function 같은학교(a As String, b As String) As Boolean
            ' "가나 초등학교" and "가나초등학교" both reduce to "가나" and match. An empty result never matches
            ' anything.
            Dim x = If(a, "").Replace(" ", "").Replace("초등학교", "").Trim()
            Dim y = If(b, "").Replace(" ", "").Replace("초등학교", "").Trim()
            Return x <> "" AndAlso x = y
        End Function

        ''' <summary>이름으로 유일하게 찾아진 학교코드만 준다(여럿·없음 → 빈문자열)</summary>
        Public Function 학교코드조회(시도 As String, 학교명 As String) As String
            Try
                Dim 청 = 교육청코드(시도)
                If 청 = "" OrElse 학교명 = "" Then Return ""
                ' Only the first page of up to 20 schools is requested.
                Dim url = "https://open.neis.go.kr/hub/schoolInfo?Type=json&pIndex=1&pSize=20" &
                          "&ATPT_OFCDC_SC_CODE=" & 청 & "&SCHUL_NM=" & Uri.EscapeDataString(학교명)
                Using doc = GetJson(url)
                    Dim 결 = RowList(doc, "schoolInfo")
                    If 결 Is Nothing OrElse 결.Count = 0 Then Return ""
                    Dim 정확이름 = 학교명.Replace(" ", "").Trim()
                    Dim 코드 As String = ""
                    Dim 건수 As Integer = 0
                    For Each 행 In 결
                        ' Names are compared with spaces removed, and the count tracks how many
                        ' rows match exactly.
                        If S(행, "SCHUL_NM").Replace(" ", "").Trim() = 정확이름 Then
                            건수 += 1
                            코드 = S(행, "SD_SCHUL_CODE")
                        End If
                    Next
                    ' When no name matches exactly but the API returned a single row, that row is
                    ' accepted.
                    If 건수 = 0 AndAlso 결.Count = 1 Then 건수 = 1 : 코드 = S(결(0), "SD_SCHUL_CODE")
                    If 건수 <> 1 Then Return ""            ' 유일하지 않으면 고르지 않는다(안전)
                    Return 코드
                End Using
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>후보 목록(학교명, 코드, 도로명주소)</summary>
        Public Function 학교후보(시도 As String, 학교명 As String) As List(Of String())
            Dim 결 As New List(Of String())
            Try
                Dim 청 = 교육청코드(시도)
                If 청 = "" Then Return 결
                ' Up to 10 rows are returned as they arrive, with no filtering by name, for a user
                ' to choose from.
                Dim url = "https://open.neis.go.kr/hub/schoolInfo?Type=json&pIndex=1&pSize=10" &
                          "&ATPT_OFCDC_SC_CODE=" & 청 & "&SCHUL_NM=" & Uri.EscapeDataString(학교명)
                Using doc = GetJson(url)
                    Dim rows = RowList(doc, "schoolInfo")
                    If rows Is Nothing Then Return 결
                    For Each 행 In rows
                        결.Add({S(행, "SCHUL_NM"), S(행, "SD_SCHUL_CODE"), S(행, "ORG_RDNMA")})
                    Next
                End Using
            Catch
            End Try
            Return 결
        End Function

        ''' <summary>
        ''' The database and the registry are written in separate Try blocks, so one can succeed
        ''' while the other fails.
        ''' </summary>
        Public Sub 학교코드저장(code As String, 학교명 As String)
            Try
                EasyEduDb.SetSetting("NEIS_학교코드", code.Trim())
                EasyEduDb.SetSetting("NEIS_학교명", 학교명.Trim())
            Catch
            End Try
            Try
                Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\" & 레지경로, "NeisSchoolCode", code.Trim())
                Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\" & 레지경로, "NeisSchoolName", 학교명.Trim())
            Catch
            End Try
        End Sub

        ''' <summary>하루 급식 — 메뉴(알레르기 괄호 포함)·kcal·원산지·끼니·날짜 사전</summary>
        Public Function 하루급식(시도 As String, 학교코드 As String, ymd As String) As Dictionary(Of String, String)
            Try
                Dim 청 = 교육청코드(시도)
                ' ymd must be exactly 8 characters; otherwise no request is made.
                If 청 = "" OrElse 학교코드 = "" OrElse ymd.Length <> 8 Then Return Nothing
                Dim url = "https://open.neis.go.kr/hub/mealServiceDietInfo?Type=json&pIndex=1&pSize=5" &
                          "&ATPT_OFCDC_SC_CODE=" & 청 & "&SD_SCHUL_CODE=" & 학교코드 & "&MLSV_YMD=" & ymd
                Using doc = GetJson(url)
                    Dim rows = RowList(doc, "mealServiceDietInfo")
                    If rows Is Nothing OrElse rows.Count = 0 Then Return Nothing
                    Dim pick = rows(0)
                    ' A row whose meal code is "2" is preferred; otherwise the first row is used.
                    For Each r In rows           ' 점심(코드 2) 우선
                        If S(r, "MMEAL_SC_CODE") = "2" Then pick = r : Exit For
                    Next
                    Dim 메뉴들 As New List(Of String)
                    ' Each piece SplitMealItems returns is normalized, and pieces that come back
                    ' empty are dropped.
                    For Each 조각 In Modules.Today.MealAllergy.SplitMealItems(S(pick, "DDISH_NM"))
                        Dim 줄 = 메뉴항목정리(조각)
                        If 줄 <> "" Then 메뉴들.Add(줄)
                    Next
                    ' A day whose menu yields no lines returns Nothing rather than a dictionary
                    ' without a menu.
                    If 메뉴들.Count = 0 Then Return Nothing
                    Dim d As New Dictionary(Of String, String)
                    d.Add("menu", String.Join(vbLf, 메뉴들))                              ' 메뉴마다 한 줄
                    ' Both spellings of the unit are removed, so "650.3 Kcal" becomes "650.3".
                    d.Add("kcal", S(pick, "CAL_INFO").Replace("Kcal", "").Replace("kcal", "").Trim())
                    ' HTML line breaks in the origin text become newline characters.
                    d.Add("origin", S(pick, "ORPLC_INFO").Replace("<br/>", vbLf))
                    d.Add("type", S(pick, "MMEAL_SC_NM"))
                    d.Add("date", S(pick, "MLSV_YMD"))
                    Return d
                End Using
            Catch
                Return Nothing
            End Try
        End Function

        ' 메뉴 조각 하나 — 괄호 번호 빈칸 통일: '쌀밥 (5. 6)' → '쌀밥(5.6)'
        Private Function 메뉴항목정리(항목 As String) As String
            항목 = If(항목, "").Trim()
            항목 = System.Text.RegularExpressions.Regex.Replace(
                    항목, "\s+\(([0-9\. ]+)\)\s*$",
                    Function(m) "(" & m.Groups(1).Value.Replace(" ", "") & ")")
            ' Only a parenthesis at the end of the item that contains nothing but digits, dots and
            ' spaces is rewritten; other text keeps its spacing.
            Return 항목.Trim()
        End Function

        ''' <summary>
        ''' The same HKEY_CURRENT_USER key is read by 학교코드 and written by 학교코드저장.
        ''' </summary>
        Private Const 레지경로 As String = "Software\MibeVia\EasyeduTogether"

    End Module

End Namespace
