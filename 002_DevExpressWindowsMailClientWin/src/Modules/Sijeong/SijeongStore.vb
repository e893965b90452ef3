' Stores each class's daily timetable settings (first period start, lesson, break and lunch
' lengths, period counts) in a local SQLite table keyed by year, grade and class, and can send
' them to or load them from a school-wide server table. Every read and write first makes sure the
' database is initialised and the table exists. Reads fall back from the class row to a grade row,
' then a school-wide row, then a standard form. The class list comes from the server's grade/class
' data, cached for five minutes, with the local registration table and a fixed 6×3 list as
' fallbacks.
Imports System.Data.SQLite
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Sijeong
''' <summary>
''' 학급시정표 — 학년·반별 첫교시·수업시간·쉬는시간·급식시각 등을 SQLite 에 담는다.
''' </summary>
Public Module SijeongStore
    Public Const 표이름 As String = "학급시정표"

    ' ── 학년·반별 학급목록 정본 — 서버의 학반 자료를 5분 동안 캐시한다 ──
    ' 이 정본은 학년 1..6 / 반 1..n 이다.
    Private _정본캐시 As List(Of Tuple(Of Integer, Integer))
    ''' <summary>
    ''' Paired with the cached list: the list is reused only while this stamp is under five minutes
    ''' old, and a failed or empty server load leaves both fields unchanged.
    ''' </summary>
    Private _정본때 As DateTime = DateTime.MinValue

    ''' <summary>
    ''' The primary key (year, grade, class) allows exactly one row per class per year; 저장 relies on
    ''' it so that INSERT OR REPLACE overwrites instead of duplicating.
    ''' </summary>
    Private Sub 표만들기(conn As SQLiteConnection)
        Using cmd As New SQLiteCommand("CREATE TABLE IF NOT EXISTS 학급시정표 (" & _
            "  연도 TEXT NOT NULL, 학년 INTEGER NOT NULL, 반 INTEGER NOT NULL, " & _
            " 첫교시 TEXT, 수업분 INTEGER, 쉬는분 INTEGER, 중간놀이분 INTEGER, " & _
            " 급식시작 TEXT, 급식분 INTEGER, 오교시시작 TEXT, 최대교시 INTEGER, 급식앞교시 INTEGER, " & _
            " PRIMARY KEY (연도, 학년, 반))", conn)
            cmd.ExecuteNonQuery()
        End Using
        ' 예전에 만들어 둔 표(「급식앞교시」열이 없던 시절)에 빠진 열을 덧붙인다(있으면 실패 — 무시).
        Try
            ' On a table that already has this column the ALTER throws, and the empty Catch
            ' swallows it, so this step can run on every connection.
            Using cmd2 As New SQLiteCommand("ALTER TABLE 학급시정표 ADD COLUMN 급식앞교시 INTEGER", conn)
                cmd2.ExecuteNonQuery()
            End Using
        Catch
        End Try
    End Sub

    Private Sub 준비()
        ' Initialises the database lazily on first use, when no path has been set yet.
        If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
    End Sub

    ''' <summary>연도·학년·반에 해당하는 시정 한 줄을 읽는다(없으면 Nothing).</summary>
    Private Function 읽기한줄(conn As SQLiteConnection, yr As String, hak As Integer, ban As Integer) As 학급시정
        Using cmd As New SQLiteCommand("SELECT 첫교시,수업분,쉬는분,중간놀이분,급식시작,급식분,오교시시작,최대교시,급식앞교시 FROM 학급시정표 WHERE 연도=@y AND 학년=@h AND 반=@b", conn)
            cmd.Parameters.AddWithValue("@y", yr) : cmd.Parameters.AddWithValue("@h", hak) : cmd.Parameters.AddWithValue("@b", ban)
            Using rd = cmd.ExecuteReader()
                If Not rd.Read() Then Return Nothing
                ' Turns NULL into "" so the caller can apply a default with a simple empty check.
                Dim gs = Function(i As Integer) As String
                             If rd.IsDBNull(i) Then Return ""
                             Return rd.GetValue(i).ToString()
                         End Function
                ' Uses the given default when the column is NULL or does not parse as an integer,
                ' for example text left in an INTEGER column.
                Dim gi = Function(i As Integer, dflt As Integer) As Integer
                             Dim n As Integer
                             If rd.IsDBNull(i) OrElse Not Integer.TryParse(rd.GetValue(i).ToString(), n) Then Return dflt
                             Return n
                         End Function
                ' Defaults: start "0900", lesson 40, break 10, long break 0, lunch 30; max periods
                ' 5 for grades 1–2, otherwise 6 (grade 0 also gets 6). The lunch-before period is
                ' clamped to 3..5, so a stored 7 becomes 5, 2 becomes 3, and NULL becomes 4.
                Return New 학급시정 With {.학년 = hak, .반 = ban, _
                    .첫교시 = If(gs(0) = "", "0900", gs(0)), .수업분 = gi(1, 40), .쉬는분 = gi(2, 10), .중간놀이분 = gi(3, 0), _
                    .급식시작 = gs(4), .급식분 = gi(5, 30), .오교시시작 = gs(6), _
                    .최대교시 = gi(7, If(hak <= 2 AndAlso hak >= 1, 5, 6)), _
                    .급식앞교시 = Math.Min(5, Math.Max(3, gi(8, 4)))}
            End Using
        End Using
    End Function

    ''' <summary>한 학급의 시정을 읽는다. yr="" 이면 올해(AppSettings.gYear). 행이 없으면 표준형을 돌려준다.</summary>
    Public Function 읽기(hak As Integer, ban As Integer, Optional yr As String = "") As 학급시정
        Dim y = If(yr = "", AppSettings.gYear, yr)
        Try
            준비()
            Using conn = EasyEduDb.GetConnection()
                표만들기(conn)
                ' 1) 이 반 → 2) 같은 학년의 「대표」(반=0) 행을 물려받기 → 3) 학교 전체 대표 → 4) 표준형.
                Dim v = 읽기한줄(conn, y, hak, ban)
                If v IsNot Nothing Then Return v
                ' Class 0 is the grade's representative row. Its copy is relabelled with the
                ' requested class and flagged as inherited, so callers can tell it was not set for
                ' this class.
                v = 읽기한줄(conn, y, hak, 0)
                If v IsNot Nothing Then
                    v.반 = ban : v.물려받음 = True : Return v
                End If
                ' Grade 0 / class 0 is the school-wide row. Because it was read with grade 0, its
                ' default max is 6, so a stored value ≤0 is recomputed for the real grade: grade 2
                ' gets 5.
                v = 읽기한줄(conn, y, 0, 0)
                If v IsNot Nothing Then
                    v.학년 = hak : v.반 = ban : v.물려받음 = True
                    If v.최대교시 <= 0 Then v.최대교시 = If(hak <= 2, 5, 6)
                    Return v
                End If
            End Using
        Catch
        End Try
        ' Reached both when no row exists at any level and when any database error occurs; the
        ' error is not reported.
        Return 학급시정.표준형(hak, ban)
    End Function

    ''' <summary>학급시정 한 줄을 저장한다(있으면 갈아끼운다). yr="" 이면 올해.</summary>
    Public Sub 저장(v As 학급시정, Optional yr As String = "")
        Dim y = If(yr = "", AppSettings.gYear, yr)
        준비()
        Using conn = EasyEduDb.GetConnection()
            표만들기(conn)
            ' Replaces the whole row, so any column not supplied here would be reset rather than
            ' kept.
            Using cmd As New SQLiteCommand("INSERT OR REPLACE INTO 학급시정표 (연도,학년,반,첫교시,수업분,쉬는분,중간놀이분,급식시작,급식분,오교시시작,최대교시,급식앞교시) VALUES (@y,@h,@b,@f,@w,@r,@m,@ls,@ld,@p5,@mx,@lp)", conn)
                cmd.Parameters.AddWithValue("@y", y) : cmd.Parameters.AddWithValue("@h", v.학년) : cmd.Parameters.AddWithValue("@b", v.반)
                ' Nothing strings are stored as defaults, not NULL, so later reads see the same
                ' values.
                cmd.Parameters.AddWithValue("@f", If(v.첫교시, "0900"))
                cmd.Parameters.AddWithValue("@w", v.수업분) : cmd.Parameters.AddWithValue("@r", v.쉬는분) : cmd.Parameters.AddWithValue("@m", v.중간놀이분)
                cmd.Parameters.AddWithValue("@ls", If(v.급식시작, "")) : cmd.Parameters.AddWithValue("@ld", v.급식분) : cmd.Parameters.AddWithValue("@p5", If(v.오교시시작, ""))
                cmd.Parameters.AddWithValue("@mx", v.최대교시)
                cmd.Parameters.AddWithValue("@lp", v.급식앞교시)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' 여러 학급분을 한 번에 저장한다.
    ''' 먼저 이 컴퓨터의 SQLite 에 담고, 설정에서 서버를 쓰면 서버 표에 함께 올린다.
    ''' </summary>
    Public Function 여러줄저장(list As IEnumerable(Of 학급시정), Optional yr As String = "") As String
        If list Is Nothing Then Return "저장할 것이 없습니다."
        ' Materialised once so the local loop and the server upload walk the same items even if
        ' the source is lazy.
        Dim xs = list.ToList()
        Dim 담음 = 0
        For Each w In xs
            ' A failed class is left out of the count and the loop goes on to the next one.
            Try : 저장(w, yr) : 담음 += 1 : Catch : End Try
        Next
        Dim 서버 = ""
        Dim 올림 = False
        Try
            If EduApiClient.UseServerApi() Then
                Dim rows As New List(Of Dictionary(Of String, String))
                For Each v In xs
                    rows.Add(New Dictionary(Of String, String) From {
                        {"grade", v.학년.ToString()}, {"cls", v.반.ToString()}, {"first", If(v.첫교시, "")},
                        {"suup", v.수업분.ToString()}, {"swim", v.쉬는분.ToString()}, {"noli", v.중간놀이분.ToString()},
                        {"lunch", If(v.급식시작, "")}, {"lunchLen", v.급식분.ToString()}, {"p5", If(v.오교시시작, "")},
                        {"maxP", v.최대교시.ToString()}, {"lunchP", v.급식앞교시.ToString()}})
                Next
                ' A result of zero or more counts as uploaded; a negative result means the server
                ' could not be reached.
                Dim n = EduApiClient.SijeongSave(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""),
                    If(yr = "", AppSettings.gYear, yr), rows)
                올림 = n >= 0
                서버 = If(n >= 0, "  ·  학교 전체에 올렸습니다",
                    "  ·  서버에 닿지 않아 이 컴퓨터에만 담았습니다")
            Else
                서버 = "  ·  서버를 쓰지 않는 설정이라 이 컴퓨터에만 담았습니다"
            End If
        Catch
            서버 = "  ·  서버에 올리지 못했습니다(이 컴퓨터에는 담겼습니다)"
        End Try
        ' With partial local failure, e.g. 3 of 5, the server wording is replaced by a shorter
        ' note that appears only when the upload succeeded.
        If 담음 < xs.Count Then
            Return "이 컴퓨터에 " & 담음 & "/" & xs.Count & "학급만 저장했습니다(나머지는 저장하지 못했습니다)" &
                If(올림, "  ·  학교 전체에는 올렸습니다", "")
        End If
        Return xs.Count & "학급 저장" & 서버
    End Function

    ''' <summary>
    ''' 서버에 올려 둔 학교 전체 시정표를 받아 이 컴퓨터에 담는다. 받은 학급 수를 돌려주며,
    ''' 서버를 쓰지 않거나 닿지 못하면 -1.
    ''' </summary>
    Public Function 서버에서받기(Optional yr As String = "") As Integer
        Try
            If Not EduApiClient.UseServerApi() Then Return -1
            ' Not using the server, a Nothing result, or any exception all yield -1. A return of 0
            ' instead means the server answered but no row was saved.
            Dim rows = EduApiClient.SijeongLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""),
                If(yr = "", AppSettings.gYear, yr))
            If rows Is Nothing Then Return -1
            Dim n = 0
            For Each d In rows
                ' Val gives 0 for a missing or non-numeric grade or class, so such a row is saved
                ' as a grade or school-wide representative. Unlike a local read, the max period
                ' defaults to 6 whatever the grade.
                Dim v As New 학급시정 With {
                    .학년 = CInt(Val(값(d, "grade"))), .반 = CInt(Val(값(d, "cls"))),
                    .첫교시 = If(값(d, "first") = "", "0900", 값(d, "first")),
                    .수업분 = 셈(값(d, "suup"), 40), .쉬는분 = 셈(값(d, "swim"), 10), .중간놀이분 = 셈(값(d, "noli"), 0),
                    .급식시작 = 값(d, "lunch"), .급식분 = 셈(값(d, "lunchLen"), 30),
                    .오교시시작 = 값(d, "p5"), .최대교시 = 셈(값(d, "maxP"), 6),
                    .급식앞교시 = Math.Min(5, Math.Max(3, 셈(값(d, "lunchP"), 4)))}
                ' Only negative grades or classes are dropped; zero is kept because it marks
                ' representative rows.
                If v.학년 < 0 OrElse v.반 < 0 Then Continue For
                Try : 저장(v, yr) : n += 1 : Catch : End Try
            Next
            Return n
        Catch
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' A missing key, a Nothing value or a Nothing dictionary all read as "".
    ''' </summary>
    Private Function 값(d As Dictionary(Of String, String), k As String) As String
        Dim v As String = Nothing
        If d IsNot Nothing AndAlso d.TryGetValue(k, v) Then Return If(v, "")
        Return ""
    End Function

    Private Function 셈(s As String, dflt As Integer) As Integer
        Dim n As Integer
        ' Trims before parsing: " 45 " gives 45, but "45분" falls back to the default.
        If Integer.TryParse(If(s, "").Trim(), n) Then Return n
        Return dflt
    End Function

    ''' <summary>한 학급의 급식 시작·끝 시각(문자열 둘). yr="" 이면 올해; 급식블록이 없으면 빈 문자열 둘.</summary>
    Public Function 급식시간(hak As Integer, ban As Integer, Optional yr As String = "") As Tuple(Of String, String)
        Dim 시정 = 읽기(hak, ban, yr)
        ' A negative first index means the timetable has no lunch block.
        Dim idx = 시정.급식시각()
        If idx.Item1 < 0 Then Return Tuple.Create("", "")
        Return Tuple.Create(학급시정.보기(학급시정.시각(idx.Item1)), 학급시정.보기(학급시정.시각(idx.Item2)))
    End Function

    ''' <summary>한 학급의 한 교시의 시작·끝 시각. yr="" 이면 올해.</summary>
    Public Function 교시시각(hak As Integer, ban As Integer, 교시 As Integer, Optional yr As String = "") As Tuple(Of Integer, Integer)
        Return 읽기(hak, ban, yr).교시시각(교시)
    End Function

    ''' <summary>두 학급의 해당 교시가 서로 겹치는지.</summary>
    Public Function 겹치나(hakA As Integer, banA As Integer, 교시A As Integer, _
                           hakB As Integer, banB As Integer, 교시B As Integer, Optional yr As String = "") As Boolean
        Dim a = 교시시각(hakA, banA, 교시A, yr)
        Dim b = 교시시각(hakB, banB, 교시B, yr)
        ' If either period has no computed time, only the period numbers are compared.
        If a.Item1 < 0 OrElse b.Item1 < 0 Then Return 교시A = 교시B
        ' Treats periods as half-open spans, so one ending exactly when the other starts does not
        ' overlap.
        Return a.Item1 < b.Item2 AndAlso b.Item1 < a.Item2
    End Function

    ' ── 학년·반별 학급목록 — 정본: 서버의 학반 자료, 5분 캐시.
    '    로컬 학반등록 표·기본형은 정본이 비었을 때의 뒷받침. ──

    Private Function 정본학급목록() As List(Of Tuple(Of Integer, Integer))
        Try
            ' Served from cache for up to five minutes; a Nothing return here makes 학급목록 fall back
            ' to local data.
            If _정본캐시 IsNot Nothing AndAlso (DateTime.Now - _정본때).TotalMinutes < 5 Then Return _정본캐시
            If Not EduApiClient.UseServerApi() Then Return Nothing
            Dim city = If(AppSettings.gCity, "")
            Dim school = If(AppSettings.gSchool, "")
            ' Adds the school-type suffix when it is missing, so the server lookup receives the
            ' full school name.
            If school <> "" AndAlso Not school.EndsWith("초등학교") Then school &= "초등학교"
            If school = "" Then Return Nothing
            Dim rows = EduApiClient.GradeClassLoad(city, school)
            If rows Is Nothing Then Return Nothing
            Dim 목록 As New List(Of Tuple(Of Integer, Integer))
            For Each r In rows
                Dim gA = If(r.ContainsKey("grade"), If(r("grade"), ""), "").Trim()
                Dim cA = If(r.ContainsKey("class"), If(r("class"), ""), "").Trim()
                ' Skips subject-teacher and non-subject entries, which have no homeroom class.
                If gA = "" OrElse cA = "" OrElse gA = "전담" OrElse gA = "비교과" Then Continue For
                Dim gN = 숫자만(gA), cN = 숫자만(cA)
                ' Keeps only grades 1–6 and classes 1 or higher; unparseable labels become 0 and
                ' are dropped.
                If gN < 1 OrElse gN > 6 OrElse cN < 1 Then Continue For
                ' Removes duplicates with a linear scan, so a class listed twice on the server
                ' appears once.
                If Not 목록.Any(Function(t) t.Item1 = gN AndAlso t.Item2 = cN) Then 목록.Add(Tuple.Create(gN, cN))
            Next
            If 목록.Count = 0 Then Return Nothing
            목록 = 목록.OrderBy(Function(t) t.Item1).ThenBy(Function(t) t.Item2).ToList()
            _정본캐시 = 목록 : _정본때 = DateTime.Now
            Return 목록
        Catch
            Return Nothing
        End Try
    End Function

    Private Function 숫자만(v As String) As Integer
        Dim s As New System.Text.StringBuilder()
        For Each ch In If(v, "")
            ' Keeps only the first run of digits: "3학년" gives 3, "2-10" gives 2, "반" gives 0.
            If Char.IsDigit(ch) Then s.Append(ch) : Continue For
            If s.Length > 0 Then Exit For
        Next
        Dim n = 0 : Integer.TryParse(s.ToString(), n) : Return n
    End Function

    ''' <summary>학급목록(학년, 반) — 정본(학년1..6 / 반1..n) → 로컬 학반등록 표 → 기본형.</summary>
    Public Function 학급목록() As List(Of Tuple(Of Integer, Integer))
        Dim 정본 = 정본학급목록()
        ' The server list wins whenever it has at least one class.
        If 정본 IsNot Nothing AndAlso 정본.Count > 0 Then Return 정본
        Dim xs As New List(Of Tuple(Of Integer, Integer))
        Try
            준비()
            Using conn = EasyEduDb.GetConnection()
                ' Counts only homeroom registrations (division NULL or 담임), limited to grades 1–6.
                Using cmd As New SQLiteCommand("SELECT DISTINCT 학년, 반 FROM 학반등록 WHERE 학년 BETWEEN 1 AND 6 AND 반 >= 1 AND (구분 IS NULL OR 구분='담임') ORDER BY 학년, 반", conn)
                    Using rd = cmd.ExecuteReader()
                        While rd.Read()
                            xs.Add(Tuple.Create(Convert.ToInt32(rd.GetValue(0)), Convert.ToInt32(rd.GetValue(1))))
                        End While
                    End Using
                End Using
            End Using
        Catch
        End Try
        If xs.Count = 0 Then
            ' With no server list and no local rows, it returns grades 1–6 with classes 1–3 each,
            ' 18 entries in all.
            For hak = 1 To 6 : For ban = 1 To 3 : xs.Add(Tuple.Create(hak, ban)) : Next : Next
        End If
        Return xs
    End Function
End Module
End Namespace
