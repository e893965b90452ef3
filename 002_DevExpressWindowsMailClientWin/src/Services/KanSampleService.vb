' Builds the list of other schools' curriculum samples by merging the file server's listing
' (cached on disk for six hours, and in memory once a non-empty list is built) with new-format
' entries from the national share API, then filters, downloads and previews them. ListAll turns
' server file names into region, school, grade and class through ParseName, puts API entries first
' and drops file-server new-format entries that duplicate one. Download fetches a single entry
' into the cache folder: from the API when it has an Id, otherwise from the file server.
' ReadNewFormat unpacks a downloaded .json.gz into a preview period table without saving it.
' KanShareUploader builds the same JSON shape from the local database, skips the upload when its
' MD5 fingerprint matches the one stored in the user's registry, gzips it and uploads it.
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Services
''' <summary>
''' 다른 학교 교육과정 샘플 자료 — 파일 서버(포트 8004)와 전국 자료방(서버)에서 목록을 받아 내려받는다.
''' 관련영역(.ss8) 파일은 구버전, 교육과정(.json.gz) 파일은 신버전 자료다.
''' 단순화: 시도 + 학년 두 가지로 거른다. 학교·반명은 고르지 않고 마스킹해 보여준다.
''' </summary>
Public Class KanSampleService

    ''' <summary>
    ''' Shared ReadOnly fields are set once, when the type is first used, so later changes to the
    ''' settings do not reach these two values during the run.
    ''' </summary>
    Public Shared ReadOnly ServerHost As String = ServerSettings.Value("FileServerHost", "fileserver.example")
    Public Shared ReadOnly ServerPort As Integer = ServerSettings.Port("FileServerPort", 8004)

    ''' <summary>
    ''' ParseName takes the first entry that the name starts with, so the long forms come before the
    ''' short forms they begin with: "제주특별자치도" must be tested before "제주", and "강원특별자치도" before
    ''' "강원".
    ''' </summary>
    Private Shared ReadOnly SidoNames() As String = {
        "강원특별자치도", "전북특별자치도", "충청북도", "충청남도",
        "경상북도", "경상남도", "전라북도", "전라남도",
        "제주특별자치도", "제주", "강원", "경기", "인천", "서울", "부산",
        "대구", "광주", "대전", "울산", "세종", "충북", "충남", "전북",
        "전남", "경북", "경남"}

    ''' <summary>
    ''' 목록: 전체 자료를 한 번 받아(_all 캐시) 필터만 다시 건다.
    ''' 파일 서버 목록은 "다른학교샘플\" 디스크에도 6시간 동안 캐싱한다.
    ''' </summary>
    Private Shared _all As List(Of SampleEntry) = Nothing

    ''' <summary>샘플 캐시 폴더 — "프로그램자료\Temp\다른학교샘플".</summary>
    Public Shared ReadOnly Property CacheDir As String
        Get
            Return Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "다른학교샘플")
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing and fills err when neither source yields an entry; that failure is not
    ''' cached in _all, so the next call asks the servers again.
    ''' </summary>
    Public Shared Function ListAll(ByRef err As String) As List(Of SampleEntry)
        ' On a cached hit err is left as the caller passed it.
        If _all IsNot Nothing Then Return _all
        err = ""
        ' 목록 캐시(6시간) — 서버에 매번 묻지 않고 디스크에서 읽는다.
        Dim s As String = ""
        Dim cacheFile As String = Path.Combine(CacheDir, "목록캐시.dat")
        Try
            ' The age is measured from the file's last write time, and any read error leaves s
            ' empty, which sends the code to the server below.
            If File.Exists(cacheFile) AndAlso (DateTime.Now - File.GetLastWriteTime(cacheFile)).TotalHours < 6 Then
                s = File.ReadAllText(cacheFile, Encoding.UTF8)
            End If
        Catch
        End Try
        ' 캐시가 없거나 오래됐으면 파일 서버에서 목록을 받는다(최대 3회 시도).
        If String.IsNullOrEmpty(s) Then
            Dim fc As New Connector3.File() With {.IP = ServerHost, .Port = ServerPort}
            ' A success clears any error left by an earlier attempt. The waits between attempts
            ' are 500 ms and then 1000 ms, with no wait after the third attempt.
            For attempt As Integer = 1 To 3
                Try
                    s = fc.List("")
                    err = ""
                    Exit For
                Catch ex As Exception
                    err = ex.Message
                End Try
                If attempt < 3 Then System.Threading.Thread.Sleep(500 * attempt)
            Next
            ' err is still set only when all three attempts threw, so a failed listing is neither
            ' cached on disk nor parsed.
            If err <> "" Then s = ""
            If Not String.IsNullOrEmpty(s) Then
                Try
                    Directory.CreateDirectory(CacheDir)
                    File.WriteAllText(cacheFile, s, Encoding.UTF8)
                Catch
                End Try
            End If
        End If
        Dim list As New List(Of SampleEntry)()
        If Not String.IsNullOrEmpty(s) Then
            ' The listing separates its items with character code 2. A data line can be followed
            ' by a line holding its size.
            Dim lines As String() = s.Split(New Char() {ChrW(2)})
            For i As Integer = 0 To lines.Length - 1
                Dim p As String = lines(i).Trim()
                ' "관련영역.ss8"(구버전) / "교육과정.json.gz"(신버전)로 끝나는 줄만 자료로 본다.
                ' 앞의 \ 와 경로는 떼고 파일명만 취한다.
                Dim isOldFile As Boolean = p.EndsWith("관련영역.ss8")
                Dim isNewFile As Boolean = p.EndsWith("교육과정.json.gz")
                If Not isOldFile AndAlso Not isNewFile Then Continue For
                ' For example "\자료\경기가나초31관련영역.ss8" becomes "경기가나초31관련영역.ss8".
                Dim fn As String = p.TrimStart("\"c)
                Dim slash As Integer = fn.LastIndexOf("\"c)
                If slash >= 0 Then fn = fn.Substring(slash + 1)
                If fn = "" Then Continue For
                Dim en As New SampleEntry With {.FileName = fn, .IsNewFormat = isNewFile}
                ' 다음 줄이 숫자면 파일 크기로 읽는다.
                If i + 1 < lines.Length Then Long.TryParse(lines(i + 1).Trim(), en.Size)
                ParseName(en)
                list.Add(en)
            Next
        End If
        ' 전국 자료방: 서버에 올려 둔 신버전 공유 자료를 앞에 두고, 같은 시도·학교·학년·반의
        ' 파일 서버 신버전 자료는 뺀다.
        Dim shareErr As String = ""
        ' An API failure is not fatal here. Its message is only used when the file server also
        ' produced nothing.
        Dim sharedList As List(Of SampleEntry) = ListFromApi(shareErr)
        If sharedList IsNot Nothing AndAlso sharedList.Count > 0 Then
            Dim sharedSeen As New HashSet(Of String)()
            For Each e As SampleEntry In sharedList
                sharedSeen.Add(e.Sido & "|" & e.School & "|" & e.Grade.ToString() & "|" & e.Ban)
            Next
            Dim merged As New List(Of SampleEntry)(sharedList)
            For Each e As SampleEntry In list
                ' Only new-format file-server entries are dropped for a matching
                ' region|school|grade|class key. Old .ss8 entries for the same class stay in the
                ' list.
                If e.IsNewFormat AndAlso sharedSeen.Contains(e.Sido & "|" & e.School & "|" & e.Grade.ToString() & "|" & e.Ban) Then Continue For
                merged.Add(e)
            Next
            list = merged
        End If
        ' Any file-server error in err is replaced here, by the API's message or by the generic
        ' not-found text.
        If list.Count = 0 Then
            err = If(shareErr <> "", shareErr, "서버 목록에서 공유 자료를 찾지 못했습니다.")
            Return Nothing
        End If
        _all = list
        Return _all
    End Function

    ''' <summary>
    ''' 진행창(ctx)에 알리며 목록을 받는다 — 전국 자료방(서버) 공유본을 앞에, 파일 서버 자료를 뒤에(ListAll).
    ''' 둘 다 못 받으면 Nothing.
    ''' </summary>
    Public Shared Function ListSharedWithFallback(ctx As Utils.EduBusy.Ctx) As List(Of SampleEntry)
        If ctx IsNot Nothing Then ctx.Step("전국 목록을 받는 중…")
        Dim err As String = ""
        ' The error text is discarded, so callers only see Nothing when both sources fail.
        Return ListAll(err)
    End Function

    ''' <summary>전국 자료방(서버)에 올라온 신버전 공유 자료를 SampleEntry 목록으로.</summary>
    Private Shared Function ListFromApi(ByRef err As String) As List(Of SampleEntry)
        err = ""
        ' The empty and zero arguments are passed to ask for the whole share list, with nothing
        ' narrowed.
        Dim raw = EduApiClient.ListKanShare("", 0, "", "")
        If raw Is Nothing Then
            err = "전국 자료방(서버)에 연결하지 못했습니다."
            Return Nothing
        End If
        Dim list As New List(Of SampleEntry)(raw.Count)
        For Each g In raw
            ' Id above zero is what later makes Download use the API instead of the file server.
            ' The name built from year, region, school, grade and class is also its cache file
            ' name.
            Dim en As New SampleEntry With {
                .Id = g.Id, .Year = g.Year, .Sido = g.Sido, .School = g.School,
                .Grade = g.Hak, .Ban = g.Ban.ToString(), .Size = g.Size, .IsNewFormat = True,
                .FileName = g.Year & "_" & g.Sido & g.School & CStr(g.Hak) & CStr(g.Ban) & "교육과정.json.gz"
            }
            list.Add(en)
        Next
        Return list
    End Function

    ''' <summary>
    ''' Worked example: "경기가나초31관련영역.ss8" loses ".ss8", then "관련영역", which leaves "경기가나초31". The
    ''' region is "경기" and rest is "가나초31". The first digit 1–6 is 3 at index 3, so School = "가나초",
    ''' Grade = 3 and Ban = "1".
    ''' </summary>
    Private Shared Sub ParseName(en As SampleEntry)
        Dim s As String = en.FileName
        ' Both suffix tests run in turn; a name has only one of the two extensions, so at most one
        ' of them strips anything.
        If s.EndsWith(".ss8") Then s = s.Substring(0, s.Length - 4)
        If s.EndsWith(".json.gz") Then s = s.Substring(0, s.Length - 8)
        ' 파일명 끝의 관련영역/교육과정 표식을 뗀다.
        Dim body As String = s
        If body.EndsWith("관련영역") Then
            body = body.Substring(0, body.Length - 4)
        ElseIf body.EndsWith("교육과정") Then
            body = body.Substring(0, body.Length - 4)
        End If
        Dim rest As String = body
        ' If no region matches, Sido stays "" and rest is the whole body.
        For Each sd As String In SidoNames
            If body.StartsWith(sd) Then
                en.Sido = sd
                rest = body.Substring(sd.Length)
                Exit For
            End If
        Next
        ' rest = 학교명 + 학년 + 반 — 첫 숫자(1~6)가 학년.
        Dim gradePos As Integer = -1
        ' The scan stops at the first digit from 1 to 6, so a digit 7–9 or 0 in the school name is
        ' skipped. A name with no such digit keeps Grade 0, and the whole rest becomes School.
        For i As Integer = 0 To rest.Length - 1
            Dim ch As Char = rest(i)
            If ch >= "1"c AndAlso ch <= "6"c Then
                en.Grade = CInt(ch.ToString())
                gradePos = i
                Exit For
            End If
        Next
        en.School = If(gradePos > 0, rest.Substring(0, gradePos), rest)
        ' Everything after the grade digit is the class, including a class name with several
        ' characters; it becomes "" when the grade digit is the last character.
        en.Ban = If(gradePos >= 0 AndAlso gradePos + 1 <= rest.Length, rest.Substring(gradePos + 1), "")
    End Sub

    ''' <summary>시도(빈문자면 전체) + 학년(0이면 전체)로 거른다. 학교·반명은 고르지 않는다.</summary>
    Public Shared Function Filter(all As List(Of SampleEntry), grade As Integer, sido As String) As List(Of SampleEntry)
        Dim r As New List(Of SampleEntry)
        If all Is Nothing Then Return r
        For Each e As SampleEntry In all
            ' A grade outside 1–6, such as 0, applies no grade filter, and an empty sido applies
            ' no region filter. The result is always a new list and never Nothing.
            If grade >= 1 AndAlso grade <= 6 AndAlso e.Grade <> grade Then Continue For
            If sido <> "" AndAlso e.Sido <> sido Then Continue For
            r.Add(e)
        Next
        Return r
    End Function

    ''' <summary>자료 한 개를 다운로드(이미 캐시에 있으면 그대로 사용). 반환: 로컬 경로.</summary>
    Public Shared Function Download(en As SampleEntry, ByRef err As String) As String
        err = ""
        Try
            Directory.CreateDirectory(CacheDir)
        Catch
        End Try
        ' FileName can come straight from the server listing, so the combined path is checked
        ' before anything is written.
        Dim p As String = Path.Combine(CacheDir, en.FileName)
        ' Rejects names that resolve outside the cache folder, such as ones with ".." segments or
        ' a rooted path, which Path.Combine would otherwise follow.
        If Not IsInsideCacheDir(p) Then
            err = "자료 파일 이름이 올바르지 않습니다."
            Return Nothing
        End If
        Try
            ' A non-empty file already in the cache is reused without contacting either server. An
            ' empty one is downloaded again.
            If File.Exists(p) AndAlso New FileInfo(p).Length > 0 Then Return p
        Catch
        End Try
        ' 전국 자료방(서버 자료실) 자료 — Connector3 경로가 아니라 API 로 받는다.
        If en.Id > 0 Then
            ' API entries get exactly one attempt with no retry. A missing or empty response is
            ' reported as a failure.
            Dim bytes() As Byte = EduApiClient.DownloadKanShare(en.Id)
            If bytes Is Nothing OrElse bytes.Length = 0 Then
                err = "전국 자료방(서버)에서 자료를 받지 못했습니다."
                Return Nothing
            End If
            Try
                File.WriteAllBytes(p, bytes)
                Return p
            Catch ex As Exception
                err = ex.Message
                Return Nothing
            End Try
        End If
        ' 파일 서버 — Down(서버의 파일 이름, 로컬 저장 경로, 이어받을 바이트 위치(신규는 0)).
        Dim fc As New Connector3.File() With {.IP = ServerHost, .Port = ServerPort}
        Dim ok As Boolean = False
        ' Retries follow the same 500 ms then 1000 ms pattern as the listing in ListAll.
        For attempt As Integer = 1 To 3
            Try
                ok = fc.Down(en.FileName, p, 0)
            Catch ex As Exception
                ok = False : err = ex.Message
            End Try
            If ok Then Exit For
            If attempt < 3 Then System.Threading.Thread.Sleep(500 * attempt)
        Next
        ' Down returning True alone is not enough: the file must exist and be non-empty, or it
        ' counts as a failure.
        If ok AndAlso File.Exists(p) AndAlso New FileInfo(p).Length > 0 Then Return p
        Try
            ' A partial or empty file is removed so the cache check above does not reuse it next
            ' time.
            If File.Exists(p) Then File.Delete(p)
        Catch
        End Try
        If err = "" Then err = "서버에서 파일을 받지 못했습니다."
        Return Nothing
    End Function

    Private Shared Function IsInsideCacheDir(p As String) As Boolean
        Try
            ' The trailing separator stops a sibling folder whose name begins with the cache
            ' folder's name from passing the prefix test.
            Dim baseDir As String = Path.GetFullPath(CacheDir).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim full As String = Path.GetFullPath(p)
            ' The comparison ignores case, which fits Windows paths. Any exception from
            ' GetFullPath, for example on illegal characters, counts as outside.
            Return full.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>받은 .json.gz(신버전: 한 반의 두 학기 교육과정)을 미리보기용 가상 차시 표에 채운다 — 저장하지 않는다.</summary>
    Public Shared Function ReadNewFormat(gzPath As String, ByRef err As String) As DataTable
        err = ""
        Try
            Dim json As String
            Using fs As New FileStream(gzPath, FileMode.Open, FileAccess.Read)
                Using gz As New GZipStream(fs, CompressionMode.Decompress)
                    Using rd As New StreamReader(gz, Encoding.UTF8)
                        json = rd.ReadToEnd()
                    End Using
                End Using
            End Using
            If String.IsNullOrEmpty(json) Then
                err = "받은 자료가 비어 있습니다."
                Return Nothing
            End If
            ' The JSON read here has the shape that KanShareUploader.BuildPayload writes: a
            ' "subjects" array whose items carry hakki, code, name and the subject's own JSON as a
            ' string.
            Dim chasi As DataTable = Modules.CurriculumSeedBuilder.NewChasiTable()
            Using doc As JsonDocument = JsonDocument.Parse(json)
                Dim subjectsElt As JsonElement
                ' Only a missing "subjects" is reported here. A value that is not an array, or a
                ' field that is not a string, throws and ends up in the Catch below as the
                ' exception message.
                If Not doc.RootElement.TryGetProperty("subjects", subjectsElt) Then
                    err = "자료 형식이 다릅니다(subjects 없음)."
                    Return Nothing
                End If
                For Each s As JsonElement In subjectsElt.EnumerateArray()
                    Dim hakki As String = "", code As String = "", name As String = "", js As String = ""
                    Dim v As JsonElement
                    If s.TryGetProperty("hakki", v) Then hakki = v.GetString()
                    If s.TryGetProperty("code", v) Then code = v.GetString()
                    If s.TryGetProperty("name", v) Then name = v.GetString()
                    If s.TryGetProperty("json", v) Then js = v.GetString()
                    ' A missing or JSON-null "json" property leaves js empty or Nothing; both
                    ' equal "" in VB, so the subject is skipped.
                    If js = "" Then Continue For
                    Modules.CurriculumSeedBuilder.AppendChasiRowsFromJson(chasi, hakki, code, name, js)
                Next
            End Using
            ' A file that parses but adds no rows is still treated as a failure.
            If chasi.Rows.Count = 0 Then
                err = "펴 볼 차시가 없습니다."
                Return Nothing
            End If
            Return chasi
        Catch ex As Exception
            err = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Entries come either from parsed server file names (Id 0, Year empty) or from the share API
    ''' (Id and Year filled, IsNewFormat True).
    ''' </summary>
    Public Class SampleEntry
        Public FileName As String = ""
        Public Sido As String = ""
        Public School As String = ""
        Public Grade As Integer = 0
        Public Ban As String = ""
        Public Size As Long = 0
        Public IsNewFormat As Boolean = False       ' .json.gz (신버전) — 두 학기 자료
        Public Id As Integer = 0                         ' 전국 자료방(서버) 자료면 자료방 아이디
        Public Year As String = ""                       ' 연도(자료방 기준)

        ''' <summary>화면 표시용 이름 — 학교 부분을 "○○초"로 가린다.</summary>
        Public ReadOnly Property MaskedName As String
            Get
                Dim s As String = If(Sido <> "", Sido, "시도미상")
                ' The class is shown as grade-class only when it is one to three digits. For
                ' example Grade 3 and Ban "1" give "경기 ○○초 3-1".
                Dim numericBan As Boolean = Ban <> "" AndAlso Ban.Length <= 3
                If numericBan Then
                    For Each ch As Char In Ban
                        If Not Char.IsDigit(ch) Then numericBan = False : Exit For
                    Next
                End If
                ' Any other class value, including an empty one, falls back to the grade alone,
                ' for example "경기 ○○초 3학년".
                Return s & " ○○초 " & If(numericBan, Grade.ToString() & "-" & Ban, Grade.ToString() & "학년")
            End Get
        End Property
    End Class

End Class
End Namespace

Namespace Services
''' <summary>
''' Share is the entry point; the other members serve it or read what it recorded in the current
''' user's registry.
''' </summary>
Public Module KanShareUploader

    Private Const RegPath As String = "Software\LanleNix\Main"

    Public Function RemoteFileName(sido As String, school As String, hak As Integer, ban As Integer) As String
        ' The name follows the new-format pattern that ListAll recognises and ParseName splits,
        ' such as "경기가나초31교육과정.json.gz".
        Return Clean(sido) & Clean(school) & CStr(hak) & CStr(ban) & "교육과정.json.gz"
    End Function

    Private Function Clean(s As String) As String
        ' Spaces and both slashes are removed along with invalid file-name characters, so " 가 나초 "
        ' becomes "가나초". Nothing becomes "".
        Dim r As String = If(s, "").Trim()
        For Each c As Char In Path.GetInvalidFileNameChars()
            r = r.Replace(c.ToString(), "")
        Next
        Return r.Replace(" ", "").Replace("\", "").Replace("/", "")
    End Function

    ''' <summary>한 학년의 두 학기 교육과정을 JSON 으로 묶는다.</summary>
    Public Function BuildPayload(hak As Integer, 연도 As String) As String
        Dim sb As New StringBuilder(256 * 1024)
        ' Example output:
        ' {"ver":1,"grade":3,"year":"…","made":"","subjects":[{"hakki":"1학기","code":"…","name":"…","json":"…"}]}.
        ' ReadNewFormat reads the subjects part of this.
        sb.Append("{""ver"":1,""grade"":").Append(hak)
        sb.Append(",""year"":").Append(JsStr(연도))
        ' "made" is written empty on purpose: Share fingerprints the payload first and only then
        ' replaces this exact empty slot with the current time.
        sb.Append(",""made"":").Append(JsStr(""))
        sb.Append(",""subjects"":[")
        Dim first As Boolean = True
        For Each hakki As String In New String() {"1학기", "2학기"}
            Dim dt As DataTable = Nothing
            Try
                ' A semester whose query throws or returns Nothing is skipped, so a payload may
                ' hold only one semester or none at all.
                dt = Data.EasyEduDb.GetAll교육과정2목록(hak, hakki, 연도)
            Catch
            End Try
            If dt Is Nothing Then Continue For
            For Each row As DataRow In dt.Rows
                Dim js As String = row("데이터").ToString()
                If String.IsNullOrEmpty(js) Then Continue For
                ' The first flag puts commas only between subject objects, and it is shared across
                ' both semesters.
                If Not first Then sb.Append(",")
                first = False
                sb.Append("{""hakki"":").Append(JsStr(hakki))
                sb.Append(",""code"":").Append(JsStr(row("교과코드").ToString()))
                sb.Append(",""name"":").Append(JsStr(row("교과명").ToString()))
                sb.Append(",""json"":").Append(JsStr(js))
                sb.Append("}")
            Next
        Next
        sb.Append("]}")
        Return sb.ToString()
    End Function

    Private Function JsStr(s As String) As String
        Dim v As String = If(s, "")
        Dim sb As New StringBuilder(v.Length + 16)
        sb.Append(""""c)
        For Each ch As Char In v
            Select Case ch
                Case """"c : sb.Append("\""")
                Case "\"c : sb.Append("\\")
                Case ChrW(8) : sb.Append("\b")
                Case ChrW(9) : sb.Append("\t")
                Case ChrW(10) : sb.Append("\n")
                Case ChrW(12) : sb.Append("\f")
                Case ChrW(13) : sb.Append("\r")
                Case Else
                    If AscW(ch) < 32 Then
                        sb.Append("\u").Append(AscW(ch).ToString("x4"))
                    Else
                        sb.Append(ch)
                    End If
            End Select
        Next
        sb.Append(""""c)
        Return sb.ToString()
    End Function

    Public Function Fingerprint(payload As String) As String
        Using md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            Dim hash() As Byte = md5.ComputeHash(Encoding.UTF8.GetBytes(If(payload, "")))
            ' BitConverter gives uppercase hex pairs joined by dashes; removing the dashes leaves
            ' a 32-character string, which is the form stored in the registry.
            Return BitConverter.ToString(hash).Replace("-", "")
        End Using
    End Function

    Private Function RegRead(name As String) As String
        Try
            ' A missing key, a missing value or any error yields "", so a first share never
            ' matches a stored fingerprint.
            Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(RegPath)
                If k Is Nothing Then Return ""
                Return If(k.GetValue(name), "").ToString()
            End Using
        Catch
            Return ""
        End Try
    End Function

    Private Sub RegWrite(name As String, value As String)
        Try
            Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RegPath)
                If k IsNot Nothing Then k.SetValue(name, value)
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>이 반(학년·반)을 마지막으로 올린 시각.</summary>
    Public Function LastSharedAt(hak As Integer, ban As Integer) As String
        ' The value has the "yyyy-MM-dd HH:mm" form that Share writes, or "" if this grade and
        ' class were never uploaded.
        Return RegRead("공유시각_" & hak.ToString() & "_" & ban.ToString())
    End Function

    ''' <summary>
    ''' Ok with Skipped means nothing needed sending, either because the user is not registered or
    ''' because the content is unchanged. Ok False always comes with an Error message.
    ''' </summary>
    Public Class ShareResult
        Public Ok As Boolean = False
        Public Skipped As Boolean = False
        Public Bytes As Integer = 0       ' 압축 후 올린 크기(바이트)
        Public RawBytes As Integer = 0    ' 압축 전 JSON 크기
        Public [Error] As String = ""
        Public FileName As String = ""    ' 전국 자료방에 올린 이름
    End Class

    ''' <summary>학년·반 한 개를 전국 자료방(서버)에 올린다(정식회원일 때만).
    ''' 이미 같은 내용이면 보내지 않는다(지문 비교). force 는 지문을 무시하고 다시 올린다.</summary>
    Public Function Share(hak As Integer, ban As Integer, 연도 As String, Optional force As Boolean = False, Optional progress As Action(Of String) = Nothing) As ShareResult
        Dim r As New ShareResult()
        Try
            ' An unregistered user gets a success with Skipped set, not an error, so callers can
            ' treat it as nothing to do.
            If Not AppSettings.IsRegistered() Then
                r.Ok = True : r.Skipped = True : Return r
            End If
            If progress IsNot Nothing Then progress("공유할 자료를 모으고 있습니다…")
            Dim sido As String = AppSettings.gCity
            Dim school As String = AppSettings.gSchool
            If Clean(sido) = "" OrElse Clean(school) = "" Then
                r.Error = "학교 정보가 없습니다." : Return r
            End If
            Dim payload As String = BuildPayload(hak, 연도)
            r.RawBytes = Encoding.UTF8.GetByteCount(payload)
            ' A payload ending in an empty subjects array means neither semester produced a
            ' subject.
            If r.RawBytes < 32 OrElse payload.EndsWith(",""subjects"":[]}") Then
                r.Error = "보낼 자료가 없습니다." : Return r
            End If
            ' 자료 지문(압축 전 JSON)을 로컬 기록과 비교해 같으면 다시 올리지 않는다.
            Dim fp As String = Fingerprint(payload)
            ' The fingerprint is kept per grade and class, so each class of the same grade has its
            ' own upload record.
            Dim fpKey As String = "공유지문_" & hak.ToString() & "_" & ban.ToString()
            ' force skips only this comparison. The fingerprint is still saved after a successful
            ' upload.
            If Not force AndAlso RegRead(fpKey) = fp Then
                r.Ok = True : r.Skipped = True : Return r
            End If
            ' The fingerprint was taken while "made" was still empty, so the same curriculum gives
            ' the same fingerprint whatever time it is sent.
            If progress IsNot Nothing Then progress("자료를 압축하고 있습니다…")
            ' "made" 시각: 빈 문자열 자리에 실제 시각을 넣는다.
            Dim json As String = payload.Replace("," & """made""" & ":" & """""", "," & """made""" & ":" & """" & DateTime.Now.ToString("yyyyMMddHHmmss") & """")
            Dim gz As Byte()
            Using ms As New MemoryStream()
                ' leaveOpen is True, and ms.ToArray runs after the gzip stream is disposed, which
                ' writes its final compressed block into the buffer.
                Using g As New GZipStream(ms, CompressionLevel.Optimal, True)
                    Dim raw() As Byte = Encoding.UTF8.GetBytes(json)
                    g.Write(raw, 0, raw.Length)
                End Using
                gz = ms.ToArray()
            End Using
            r.Bytes = gz.Length
            r.FileName = RemoteFileName(sido, school, hak, ban)
            ' The KB figure uses integer division, so 5000 bytes shows as 4KB.
            If progress IsNot Nothing Then progress("전국 자료방에 올리고 있습니다… (" & (r.Bytes \ 1024).ToString() & "KB)")
            ' The raw JSON size and the fingerprint are sent along with the compressed bytes. A
            ' failed result returns before anything is recorded locally.
            Dim res = EduApiClient.UploadKanShare(sido, school, 연도, hak, ban, AppSettings.MyVer, fp, r.RawBytes, gz)
            If Not res.Ok Then
                r.Error = If(res.Msg <> "", res.Msg, "업로드에 실패했습니다.")
                Return r
            End If
            r.Skipped = res.Skipped
            ' The fingerprint and time are stored only after the server accepts the upload, so a
            ' failed upload is tried again next time. A failed registry write just means the next
            ' call uploads again.
            RegWrite(fpKey, fp)
            RegWrite("공유시각_" & hak.ToString() & "_" & ban.ToString(), DateTime.Now.ToString("yyyy-MM-dd HH:mm"))
            r.Ok = True
            Return r
        Catch ex As Exception
            r.Error = ex.Message : Return r
        End Try
    End Function

End Module
End Namespace
