' Finds, downloads and reads other schools' curriculum spreadsheets (.ss7) from a file server
' chosen by region. ListSido fetches the server's file listing, or a copy cached on disk or in
' memory, and turns the paths for one region into SchoolEntry rows. FilterSchools narrows those
' rows by grade, term and term code. Download fetches the chosen school's file into CacheDir, and
' ParseRows reads sheet 0 of that file into a string DataTable. Every public step reports failure
' by returning Nothing or "" and setting its ByRef err message, and never by throwing.
Imports System.IO
Imports System.Collections.Generic

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Data
Imports System.Threading

Namespace Services
Public Class CurriSampleService
    ''' <summary>
    ''' Read once when the class is first used; the second argument is the value used when the
    ''' setting is absent.
    ''' </summary>
    Public Shared ReadOnly ServerPort As Integer = ServerSettings.Port("FileServerPort", 8004)

    '=====================================================================
    '  다른학교교육과정 샘플
    '   - 시도별 서버의 목록에서 그 시도 학교들의 교육과정 파일(.ss7)을 찾는다.
    '   - 고른 학교의 .ss7 을 받아 캐시 폴더에 둔다.
    '   - 받은 .ss7 의 시트 0 을 행 DataTable 로 읽는다.
    '=====================================================================

    ' 시트 0 — 열은 찾지 않고 위치대로 읽는다:
    '   sun(0) / so 책명(22) / de(24) / kall(25) / cha(27) / ju(31) / hal(34) /
    '   je(36) / jun 준비물(39) / kall(41, 25열이 비었을 때)
    Private Const C_SUN As Integer = 0, C_BOOK As Integer = 22, C_DAE As Integer = 24, C_KAN1 As Integer = 25
    ''' <summary>
    ''' Sheet 0 is read by fixed column positions, so a file whose layout shifts columns yields
    ''' misplaced values without raising an error.
    ''' </summary>
    Private Const C_CHA As Integer = 27, C_JU As Integer = 31, C_HAL As Integer = 34
    Private Const C_JE As Integer = 36, C_JUN As Integer = 39, C_KAN2 As Integer = 41

    ''' <summary>
    ''' Holds only successful, non-empty lists, keyed by the trimmed region name, and keeps them for
    ''' the life of the process with no expiry.
    ''' </summary>
    Private Shared ReadOnly _cache As New Dictionary(Of String, List(Of SchoolEntry))

    ' 시도(sido) → 그 시도의 자료가 있는 서버
    Public Shared Function HostOf(ByVal sido As String) As String
        ' A configured FileServerHost overrides the per-region choice for every region.
        Dim 설정 = ServerSettings.Value("FileServerHost", "") : If 설정 <> "" Then Return 설정
        ' Nothing is treated as empty, and any unlisted or empty region falls through to Case
        ' Else.
        Select Case (If(sido, "")).Trim()
            Case "경기" : Return "region5.curri.example"
            Case "인천", "서울" : Return "region4.curri.example"
            Case "강원", "충남", "충북" : Return "region1.curri.example"
            Case "경남", "경북", "전남", "전북" : Return "region2.curri.example"
            Case Else : Return "region1.curri.example"
        End Select
    End Function

    ' 학교 요약 한 건.  표시는 MaskedName(예: "경기 ○○초")만 쓰고 학교명은 보여주지 않는다.
    Public Class SchoolEntry
        Public Sido As String = ""
        Public School As String = ""     ' 내부 식별용 (표시 금지)
        Public Grade As Integer = 0
        Public Hakki As Integer = 0
        Public Code As String = ""
        Public ReadOnly Property MaskedName() As String
            Get
                Return If(Sido = "", "시도미상", Sido) & " ○○초"
            End Get
        End Property
    End Class

    Public Shared ReadOnly Property CacheDir() As String
        Get
            Return Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "다른학교교육과정")
        End Get
    End Property

    ' [1단계] 이 시도 서버의 목록을 받아 이 시도 것만 추린다. (디스크 캐시 6시간)
    Public Shared Function ListSido(ByVal sido As String, ByRef err As String) As List(Of SchoolEntry)
        err = ""
        Dim s = (If(sido, "")).Trim()
        ' The defaulted name is also the cache key and the value that listing paths must match.
        If s = "" Then s = "경기"
        Dim cached As List(Of SchoolEntry) = Nothing
        ' A memory hit returns the same list instance to every caller, so callers must not modify
        ' it.
        If _cache.TryGetValue(s, cached) Then Return cached

        ' 디스크 캐시(6시간 이내)
        Dim content As String = ""
        Dim listCache As String = Path.Combine(CacheDir, "목록_" & s & ".dat")
        Try
            ' The disk copy is used only if it was written less than 6 hours ago; any read error
            ' leaves content empty, so the server is asked instead.
            If File.Exists(listCache) AndAlso (DateTime.Now - File.GetLastWriteTime(listCache)).TotalHours < 6 Then
                content = File.ReadAllText(listCache, Encoding.UTF8)
            End If
        Catch
        End Try
        If String.IsNullOrEmpty(content) Then
            Dim c As New Connector3.File()
            c.IP = HostOf(s)                     ' 이 시도의 서버
            c.Port = ServerPort
            ' Up to three attempts, waiting 500 ms and then 1000 ms between them; err keeps the
            ' last failure reason.
            For t = 1 To 3
                Try
                    content = c.List("교육과정내용")
                    If Not String.IsNullOrEmpty(content) Then err = "" : Exit For
                    err = "서버가 빈 응답을 주었습니다."
                Catch ex As Exception
                    err = ex.Message
                End Try
                If t < 3 Then Thread.Sleep(500 * t)
            Next
            If String.IsNullOrEmpty(content) Then Return Nothing
            ' A failed cache write is ignored because the listing is already in memory.
            Try
                Directory.CreateDirectory(CacheDir)
                File.WriteAllText(listCache, content, Encoding.UTF8)
            Catch
            End Try
        End If

        ' "년도\시도\학교\{학년}{학기}학기{학기코드}....ss7" 중 이 시도 것만, 행별 파싱
        Dim list As New List(Of SchoolEntry)()
        ' Entries in the listing are separated by ChrW(2).
        For Each ln In content.Split(ChrW(2))
            Dim line = ln.Trim()
            If Not line.EndsWith(".ss7") Then Continue For
            ' For "\Y\경기\S\12학기3x.ss7", p becomes {Y, 경기, S, 12학기3x.ss7}; the leading backslash is
            ' stripped so that p(0) is the year.
            Dim p = line.TrimStart("\"c).Split("\"c)
            If p.Length < 4 Then Continue For        ' 년도\시도\학교\파일명
            If p(1) <> s Then Continue For
            Dim e As New SchoolEntry With {.Sido = p(1), .School = p(2)}
            Dim fn = p(3)                            ' {학년}{학기}학기{학기코드}....ss7
            ' For "12학기3x.ss7": Grade=1, Hakki=2, "학기" is found at index 2, and Code is the
            ' character at index 4, "3".
            If fn.Length < 6 OrElse Not Char.IsDigit(fn(0)) OrElse Not Char.IsDigit(fn(1)) Then Continue For
            e.Grade = CInt(fn(0).ToString())
            e.Hakki = CInt(fn(1).ToString())
            Dim hkIdx = fn.IndexOf("학기")
            If hkIdx < 0 OrElse hkIdx + 2 >= fn.Length Then Continue For
            e.Code = fn.Substring(hkIdx + 2, 1)      ' 한 글자 학기코드
            list.Add(e)
        Next
        ' An empty result is not put in memory, so a later call parses again (from the disk copy
        ' if it is still fresh).
        If list.Count = 0 Then err = "목록에서 자료를 찾지 못했습니다." : Return Nothing
        _cache(s) = list
        Return list
    End Function

    ' [2단계] 모아둔 목록을 학년·학기·학기코드로 걸러낸다.
    Public Shared Function FilterSchools(ByVal [all] As List(Of SchoolEntry), ByVal grade As Integer,
        ByVal hakki As Integer, ByVal code As String) As List(Of SchoolEntry)
        Dim r As New List(Of SchoolEntry)()
        ' Nothing yields an empty list rather than Nothing.
        If [all] Is Nothing Then Return r
        Dim seen As New HashSet(Of String)()
        For Each e In [all]
            If e.Grade <> grade Then Continue For
            ' A hakki of 0 or less, and an empty (or Nothing) code, each match any entry.
            If hakki > 0 AndAlso e.Hakki <> hakki Then Continue For
            If code <> "" AndAlso e.Code <> code Then Continue For
            ' Keeps the first entry per region and school in list order; later files for the same
            ' school are dropped.
            If Not seen.Add(e.Sido & "|" & e.School) Then Continue For     ' 학교 1개 = 파일 1개
            r.Add(e)
        Next
        Return r
    End Function

    ' [3단계] "{년도}\학년\{시도}\{학교}\{학년}{학기}학기{학기코드}{시도}{학교}.ss7" 을 받는다.
    '         그 년도 폴더에 없으면 한 해 전 폴더에서 받는다.  (캐시 12시간)
    ' 받은 .ss7 경로를 돌려준다.
    Public Shared Function Download(ByVal sido As String, ByVal school As String, ByVal grade As Integer,
        ByVal hakki As Integer, ByVal code As String, ByVal year As String, ByRef err As String) As String
        err = ""
        Dim c As New Connector3.File()
        c.IP = HostOf(sido)
        c.Port = ServerPort
        ' E.g. grade 1, hakki 2, code "3", sido 경기, school S gives "12학기3경기S.ss7".
        Dim fileName As String = grade & hakki & "학기" & code & sido & school & ".ss7"   ' {학년}{학기}학기{학기코드}{시도}{학교}.ss7
        Dim y = 0
        ' An unparsable or non-positive year falls back to the current year.
        Integer.TryParse(If(year, ""), y)
        If y <= 0 Then y = DateTime.Now.Year

        Try : Directory.CreateDirectory(CacheDir) : Catch : End Try
        ' The local name repeats sido and school before fileName, so it differs from the server
        ' file name.
        Dim dest As String = Path.Combine(CacheDir, sido & school & fileName)
        ' Rejects a destination whose full path resolves outside CacheDir, e.g. when sido or
        ' school contains ".." or separators.
        If Not IsInsideDir(CacheDir, dest) Then err = "잘못된 파일 이름입니다." : Return ""
        Try
            ' A non-empty copy written within the last 12 hours is returned without contacting the
            ' server.
            If File.Exists(dest) AndAlso New FileInfo(dest).Length > 0 _
                    AndAlso (DateTime.Now - File.GetLastWriteTime(dest)).TotalHours < 12 Then Return dest
        Catch
        End Try

        ' 그 년도 폴더, 없으면 한 해 전 폴더
        For Each y2 In {y, y - 1}
            ' Tried first for the requested year and then for the year before, three attempts
            ' each, with 400 ms and 800 ms waits in between.
            Dim src As String = y2 & "\학년\" & sido & "\" & school & "\" & fileName   ' "{년도}\학년\"
            For t = 1 To 3
                Try
                    ' A True result counts only if a non-empty file actually exists at dest;
                    ' otherwise the next attempt runs.
                    If c.Down(src, dest, 0) Then
                        If File.Exists(dest) AndAlso New FileInfo(dest).Length > 0 Then Return dest
                    End If
                Catch ex As Exception
                    err = ex.Message
                End Try
                If t < 3 Then Thread.Sleep(400 * t)
            Next
        Next
        ' The generic message is used only when no attempt threw an exception.
        If err = "" Then err = "서버에서 파일을 받지 못했습니다."
        Return ""
    End Function

    ' target 이 baseDir 안에 있는지
    Private Shared Function IsInsideDir(ByVal baseDir As String, ByVal target As String) As Boolean
        Try
            ' Adding a trailing separator stops a sibling folder that shares the prefix, such as
            ' "…교육과정2", from passing the prefix test.
            Dim baseFull As String = Path.GetFullPath(baseDir).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Return Path.GetFullPath(target).StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
        Catch
            ' Paths that GetFullPath cannot resolve are treated as outside.
            Return False
        End Try
    End Function

    ' 교육과정 .ss7 파일 → 행 DataTable
    '   FpSpread.OpenSpreadFile 로 열어 시트 0 을 열 위치대로 읽는다.
    ' 빈 행과 안내 행은 건너뛴다.  err 에 사유.
    Public Shared Function ParseRows(ByVal path As String, ByRef err As String) As DataTable
        err = ""
        If String.IsNullOrEmpty(path) OrElse Not File.Exists(path) Then err = "파일이 없습니다." : Return Nothing
        Dim sp As FpSpread = Nothing
        Try
            Dim v As SheetView
            ' A hidden, tiny control that is never placed on a form and is used only to load the
            ' file.
            sp = New FpSpread()
            sp.Visible = False
            sp.Size = New Size(10, 10)
            If sp.Sheets.Count = 0 Then sp.Sheets.Count = 1
            sp.OpenSpreadFile(path, 0)
            If sp.Sheets.Count = 0 Then err = "시트가 없습니다." : Return Nothing
            v = sp.Sheets(0)

            Dim dt As New DataTable()
            ' Column names come from EduApiClient.CurriRowCols; if any name assigned below is
            ' missing, the assignment throws and the Catch returns Nothing.
            For Each c In EduApiClient.CurriRowCols : dt.Columns.Add(c, GetType(String)) : Next
            ' Out-of-range columns and null text become ""; line breaks become spaces so each cell
            ' is a single line.
            Dim g As Func(Of Integer, Integer, String) = Function(r, c) _
                If(c < 0 OrElse c >= v.ColumnCount, "", If(v.GetText(r, c), "").Replace(vbCrLf, " ").Replace(vbLf, " ").Trim())

            For r = 0 To v.RowCount - 1
                Dim ju = g(r, C_JU), de = g(r, C_DAE), cha = g(r, C_CHA)
                ' A row is kept only if at least one of ju, de or cha has text.
                If ju = "" AndAlso de = "" AndAlso cha = "" Then Continue For
                If ju = "필요시 입력하세요" Then Continue For
                Dim kall = g(r, C_KAN1) : If kall = "" Then kall = g(r, C_KAN2)
                Dim dr As DataRow = dt.NewRow()
                ' Pre-filling every column with "" keeps unmapped columns from holding DBNull.
                For Each c In EduApiClient.CurriRowCols : dr(c) = "" : Next
                dr("sun") = g(r, C_SUN) : dr("de") = de : dr("so") = g(r, C_BOOK)
                dr("cha") = cha : dr("ju") = ju : dr("hal") = g(r, C_HAL)
                dr("jun") = g(r, C_JUN) : dr("je") = g(r, C_JE) : dr("kall") = kall
                dt.Rows.Add(dr)
            Next
            If dt.Rows.Count = 0 Then err = "내용이 비어 있습니다." : Return Nothing
            Return dt
        Catch ex As Exception
            err = ex.Message
            Return Nothing
        Finally
            Try
                ' Finally runs even after the early Returns above, so the control is always
                ' disposed.
                If sp IsNot Nothing Then sp.Dispose()
            Catch
            End Try
        End Try
    End Function
End Class
End Namespace
