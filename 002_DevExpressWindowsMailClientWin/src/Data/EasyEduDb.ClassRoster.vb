Imports System.IO
Imports System.Data.SQLite

Namespace Data
    Partial Public Class EasyEduDb

        ' ============================================================
        '  6. 시수조정 CRUD
        ' ============================================================
        Public Shared Sub Save시수조정(학년 As Integer, 연도 As String, dt As DataTable)
            ' Replaces the whole set of adjustment rows for one grade and year. All existing rows
            ' for that pair are deleted, one row is inserted per DataTable row, and only then is
            ' the transaction committed. If any step throws, Commit is skipped and disposing the
            ' uncommitted transaction rolls it back, so the old rows stay. Rows for other grades
            ' or years are never touched.
            Using conn = GetConnection()
                Using tran = conn.BeginTransaction()
                    Using cmdDel As New SQLiteCommand("DELETE FROM 시수조정 WHERE 학년=@학년 AND 연도=@연도", conn)
                        cmdDel.Parameters.AddWithValue("@학년", 학년)
                        cmdDel.Parameters.AddWithValue("@연도", 연도)
                        cmdDel.ExecuteNonQuery()
                    End Using
                    ' Each row must carry 학기구분, 교과명, 기준시수, 증감시수, 편성시수 and 비례모드 columns, or the
                    ' indexer throws. Convert.ToInt32 throws on a DBNull hour count. 학년 and 연도
                    ' come from the arguments, not from the row, so any such columns in the table
                    ' are ignored.
                    For Each row As DataRow In dt.Rows
                        Using cmd As New SQLiteCommand("INSERT INTO 시수조정 (학년,학기구분,교과명,기준시수,증감시수,편성시수,일학기시수,이학기시수,비례모드,연도) " &
                            "VALUES (@학년,@학기구분,@교과명,@기준시수,@증감시수,@편성시수,@일학기시수,@이학기시수,@비례모드,@연도)", conn)
                            cmd.Parameters.AddWithValue("@학년", 학년)
                            cmd.Parameters.AddWithValue("@학기구분", row("학기구분").ToString())
                            cmd.Parameters.AddWithValue("@교과명", row("교과명").ToString())
                            cmd.Parameters.AddWithValue("@기준시수", Convert.ToInt32(row("기준시수")))
                            cmd.Parameters.AddWithValue("@증감시수", Convert.ToInt32(row("증감시수")))
                            cmd.Parameters.AddWithValue("@편성시수", Convert.ToInt32(row("편성시수")))
                            ' The two per-semester columns are optional in the incoming table.
                            ' When a column is absent, 0 is stored for every row instead of
                            ' failing. When it is present, each value must still convert to an
                            ' integer.
                            cmd.Parameters.AddWithValue("@일학기시수", If(dt.Columns.Contains("일학기시수"), Convert.ToInt32(row("일학기시수")), 0))
                            cmd.Parameters.AddWithValue("@이학기시수", If(dt.Columns.Contains("이학기시수"), Convert.ToInt32(row("이학기시수")), 0))
                            cmd.Parameters.AddWithValue("@비례모드", row("비례모드").ToString())
                            cmd.Parameters.AddWithValue("@연도", 연도)
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    ' Commit comes after the loop, so readers never see the delete without the new
                    ' rows. An empty DataTable commits just the delete and clears the grade and
                    ' year.
                    tran.Commit()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Read side of Save시수조정. It returns every column for the grade and year, ordered by 학기구분
        ''' and then 교과명, and returns an empty table when nothing was saved.
        ''' </summary>
        Public Shared Function Get시수조정(학년 As Integer, 연도 As String) As DataTable
            Using conn = GetConnection()
                Dim sql = "SELECT * FROM 시수조정 WHERE 학년=@학년 AND 연도=@연도 ORDER BY 학기구분, 교과명"
                Using cmd As New SQLiteCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Dim dt As New DataTable()
                    Using da As New SQLiteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                    Return dt
                End Using
            End Using
        End Function

        ' ============================================================
        '  7. 시수직렬 설정 저장/로드 (설정 테이블)
        ' ============================================================
        Public Shared Function GetSetting(키 As String, Optional 기본값 As String = "") As String
            ' When no row has the key, ExecuteScalar returns Nothing and the caller's default is
            ' used. A stored NULL comes back as DBNull, whose ToString is "", so it yields ""
            ' rather than the default.
            Using conn = GetConnection()
                Using cmd As New SQLiteCommand("SELECT 값 FROM 설정 WHERE 키=@키", conn)
                    cmd.Parameters.AddWithValue("@키", 키)
                    Dim result = cmd.ExecuteScalar()
                    Return If(result IsNot Nothing, result.ToString(), 기본값)
                End Using
            End Using
        End Function

        Public Shared Sub SetSetting(키 As String, 값 As String)
            Using conn = GetConnection()
                ' INSERT OR REPLACE overwrites a row whose 키 hits a uniqueness constraint and
                ' stamps 수정일 with local time. GetSetting reads back only 값.
                Using cmd As New SQLiteCommand("INSERT OR REPLACE INTO 설정 (키,값,수정일) VALUES (@키,@값,datetime('now','localtime'))", conn)
                    cmd.Parameters.AddWithValue("@키", 키)
                    cmd.Parameters.AddWithValue("@값", 값)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        Public Shared Sub Save시수직렬(연도 As String, x1 As String, x2 As String, x3 As String)
            ' Each value is stored under its prefix followed by the year string, so every year
            ' keeps its own three values. A Nothing argument is saved as "", the same as an empty
            ' entry.
            SetSetting("시수직렬x1_" & 연도, If(x1, ""))
            SetSetting("시수직렬x2_" & 연도, If(x2, ""))
            SetSetting("시수직렬x3_" & 연도, If(x3, ""))
        End Sub

        Public Shared Function Load시수직렬(연도 As String) As Tuple(Of String, String, String)
            Dim x1 = GetSetting("시수직렬x1_" & 연도, "")
            Dim x2 = GetSetting("시수직렬x2_" & 연도, "")
            Dim x3 = GetSetting("시수직렬x3_" & 연도, "")
            ' Nothing means "not configured" and is returned whenever x1 and x2 are both empty,
            ' even if x3 has a value. Callers must check for Nothing before reading the tuple.
            If x1 = "" AndAlso x2 = "" Then Return Nothing
            Return Tuple.Create(x1, x2, x3)
        End Function

        ' ============================================================
        '  8. 학반등록 CRUD
        ' ============================================================
        ' ============================================================
        '  학반목록
        '  - 비번 등 전부 포함 (로그인 검증은 호출자 책임)
        '  - 정렬: 1~6학년 먼저, 이후 정렬값/학년/반 오름차순
        ' ============================================================
        Public Shared Function Get학반목록() As DataTable
            ' Returns every registered class with passwords included. 아이디 falls back to "학년-반", so
            ' grade 3 class 2 with a NULL id reads as "3-2". A NULL or empty 구분 reads as 담임, and a
            ' NULL 반이름 as "". Ordering puts grades 1–6 in bucket 0 and all others in bucket 1,
            ' then sorts by 정렬, 학년 and 반. A grade-7 row therefore follows every grade 1–6 row
            ' whatever its 정렬.
            Using conn = GetConnection()
                Dim sql = "SELECT 학년, 반, 교사명, 비번사용, 비번, " &
                          "COALESCE(아이디, 학년 || '-' || 반) AS 아이디, " &
                          "COALESCE(NULLIF(구분,''), '담임') AS 구분, " &
                          "COALESCE(반이름,'') AS 반이름 " &
                          "FROM 학반등록 " &
                          "ORDER BY (CASE WHEN 학년 BETWEEN 1 AND 6 THEN 0 ELSE 1 END), 정렬, 학년, 반"
                Using cmd As New SQLiteCommand(sql, conn)
                    Dim dt As New DataTable()
                    Using da As New SQLiteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Builds a map from (요일, 교시) to subject for one class and semester. A Nothing semester is
        ''' matched as "". An empty map means nothing is stored. The Catch only rethrows, so
        ''' connection or query errors reach the caller unchanged.
        ''' </summary>
        Public Shared Function Get전담로컬(학년 As Integer, 반 As Integer, 학기 As String) As Dictionary(Of Point, String)
            Dim dict As New Dictionary(Of Point, String)()
            Try
                Using conn = GetConnection()
                    Using cmd As New SQLiteCommand("SELECT 요일, 교시, 과목 FROM 전담로컬 WHERE 학년=@h AND 반=@b AND 학기=@s", conn)
                        cmd.Parameters.AddWithValue("@h", 학년)
                        cmd.Parameters.AddWithValue("@b", 반)
                        cmd.Parameters.AddWithValue("@s", If(학기, ""))
                        Using r = cmd.ExecuteReader()
                            While r.Read()
                                ' The Point's X is 요일 and its Y is 교시. A NULL subject is stored as
                                ' "". Assigning through the indexer means a repeated (요일, 교시)
                                ' overwrites instead of throwing, so the last row read wins.
                                dict(New Point(Convert.ToInt32(r("요일")), Convert.ToInt32(r("교시")))) =
                                    If(r.IsDBNull(2), "", Convert.ToString(r("과목")))
                            End While
                        End Using
                    End Using
                End Using
            Catch
                Throw
            End Try
            Return dict
        End Function

        ''' <summary>
        ''' Writes or clears a single timetable cell. A Nothing, empty or whitespace-only subject
        ''' deletes the cell. Any other value is trimmed and upserted.
        ''' </summary>
        Public Shared Sub Save전담로컬(학년 As Integer, 반 As Integer, 학기 As String, 요일 As Integer, 교시 As Integer, 과목 As String)
            Using conn = GetConnection()
                ' If(과목, "") guards the Trim against Nothing. Without it a Nothing subject would
                ' throw instead of clearing the cell.
                If String.IsNullOrEmpty((If(과목, "")).Trim()) Then
                    Using cmd As New SQLiteCommand("DELETE FROM 전담로컬 WHERE 학년=@h AND 반=@b AND 학기=@s AND 요일=@d AND 교시=@p", conn)
                        cmd.Parameters.AddWithValue("@h", 학년)
                        cmd.Parameters.AddWithValue("@b", 반)
                        cmd.Parameters.AddWithValue("@s", If(학기, ""))
                        cmd.Parameters.AddWithValue("@d", 요일)
                        cmd.Parameters.AddWithValue("@p", 교시)
                        cmd.ExecuteNonQuery()
                    End Using
                Else
                    ' ON CONFLICT(학년,반,학기,요일,교시) needs a unique index on exactly those five
                    ' columns, or SQLite rejects the statement. On conflict only 과목 and 수정일
                    ' change.
                    Using cmd As New SQLiteCommand("INSERT INTO 전담로컬 (학년,반,학기,요일,교시,과목,수정일) " &
                        "VALUES (@h,@b,@s,@d,@p,@sub,datetime('now','localtime')) " &
                        "ON CONFLICT(학년,반,학기,요일,교시) DO UPDATE SET 과목=@sub, 수정일=datetime('now','localtime')", conn)
                        cmd.Parameters.AddWithValue("@h", 학년)
                        cmd.Parameters.AddWithValue("@b", 반)
                        cmd.Parameters.AddWithValue("@s", If(학기, ""))
                        cmd.Parameters.AddWithValue("@d", 요일)
                        cmd.Parameters.AddWithValue("@p", 교시)
                        cmd.Parameters.AddWithValue("@sub", 과목.Trim())
                        cmd.ExecuteNonQuery()
                    End Using
                End If
            End Using
        End Sub

        ' '본인등록' 된 학반만 조회
        ' - 본인등록=1 인 행만 반환
        Public Shared Function Get학반목록등록만() As DataTable
            ' Same columns, defaults and ordering as Get학반목록, filtered to rows whose 본인등록 is 1. A
            ' NULL flag counts as 0, so those rows are excluded.
            Using conn = GetConnection()
                Dim sql = "SELECT 학년, 반, 교사명, 비번사용, 비번, " &
                          "COALESCE(아이디, 학년 || '-' || 반) AS 아이디, " &
                          "COALESCE(NULLIF(구분,''), '담임') AS 구분, " &
                          "COALESCE(반이름,'') AS 반이름 " &
                          "FROM 학반등록 " &
                          "WHERE COALESCE(본인등록,0)=1 " &
                          "ORDER BY (CASE WHEN 학년 BETWEEN 1 AND 6 THEN 0 ELSE 1 END), 정렬, 학년, 반"
                Using cmd As New SQLiteCommand(sql, conn)
                    Dim dt As New DataTable()
                    Using da As New SQLiteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>
        ''' DB에서 가장 최근 수정된 학반의 아이디와 수정일
        ''' </summary>
        Public Shared Function Get최근등록학반() As Tuple(Of String, String)
            ' Finds the row with the greatest 수정일. The timestamps written in this file use
            ' datetime's 'YYYY-MM-DD HH:MM:SS' text form, which sorts chronologically as text.
            ' SQLite treats NULL as smallest, so rows without a date come last under DESC.
            Try
                Using conn = GetConnection()
                    Dim sql = "SELECT 학년, 반, COALESCE(아이디, 학년 || '-' || 반) AS 아이디, " &
                              "COALESCE(NULLIF(구분,''), '담임') AS 구분, COALESCE(수정일,'') AS 수정일 " &
                              "FROM 학반등록 ORDER BY 수정일 DESC LIMIT 1"
                    Using cmd As New SQLiteCommand(sql, conn)
                        Using r = cmd.ExecuteReader()
                            If r.Read() Then
                                Dim gubun As String = Convert.ToString(r("구분"))
                                ' The returned key depends on 구분. For 담임 rows it is rebuilt as
                                ' 학년-반, e.g. 5 and 1 give "5-1", even when the 아이디 column holds
                                ' something else. For any other 구분 the stored or derived 아이디 is
                                ' used.
                                Dim pk As String = If(gubun = "" OrElse gubun = "담임",
                                    Convert.ToString(r("학년")) & "-" & Convert.ToString(r("반")),
                                    Convert.ToString(r("아이디")))
                                Return Tuple.Create(pk, Convert.ToString(r("수정일")))
                            End If
                        End Using
                    End Using
                End Using
            Catch
            End Try
            ' An empty table and any exception both end here with ("", ""). Callers cannot tell
            ' the two apart.
            Return Tuple.Create("", "")
        End Function

        ''' <summary>
        ''' Returns the first row for the grade and class, or Nothing. Several ids can share one
        ''' 학년/반, and the query has no ORDER BY, so which matching row comes first is not fixed.
        ''' </summary>
        Public Shared Function Get학반(학년 As Integer, 반 As Integer) As DataRow
            Using conn = GetConnection()
                Dim sql = "SELECT 학년, 반, 교사명, 비번사용, 비번, " &
                          "COALESCE(아이디, 학년 || '-' || 반) AS 아이디, " &
                          "COALESCE(NULLIF(구분,''), '담임') AS 구분, " &
                          "COALESCE(반이름,'') AS 반이름 " &
                          "FROM 학반등록 WHERE 학년=@h AND 반=@b"
                Using cmd As New SQLiteCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@h", 학년)
                    cmd.Parameters.AddWithValue("@b", 반)
                    Dim dt As New DataTable()
                    Using da As New SQLiteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                    Return If(dt.Rows.Count > 0, dt.Rows(0), Nothing)
                End Using
            End Using
        End Function

        ' 아이디 기준 단건 조회 (전담/비교과 포함)
        Public Shared Function Get학반ById(아이디 As String) As DataRow
            ' Filters on the same COALESCE expression it projects, so a row whose 아이디 is NULL is
            ' still found by "학년-반". A Nothing argument is searched as "", and no match returns
            ' Nothing.
            Using conn = GetConnection()
                Dim sql = "SELECT 학년, 반, 교사명, 비번사용, 비번, " &
                          "COALESCE(아이디, 학년 || '-' || 반) AS 아이디, " &
                          "COALESCE(NULLIF(구분,''), '담임') AS 구분, " &
                          "COALESCE(반이름,'') AS 반이름 " &
                          "FROM 학반등록 WHERE COALESCE(아이디, 학년 || '-' || 반)=@id"
                Using cmd As New SQLiteCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@id", If(아이디, ""))
                    Dim dt As New DataTable()
                    Using da As New SQLiteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                    Return If(dt.Rows.Count > 0, dt.Rows(0), Nothing)
                End Using
            End Using
        End Function

        ' 레거시 시그니처 유지 (담임 전용)
        Public Shared Sub Save학반(학년 As Integer, 반 As Integer, 교사명 As String, 비번사용 As Boolean, 비번 As String, Optional 반이름 As String = Nothing, Optional 본인등록 As Boolean? = Nothing)
            ' Builds the id from the grade and class, e.g. 4 and 3 give "4-3", and always passes
            ' 담임. An existing row with that id keeps its stored grade and class.
            Save학반ById(CStr(학년) & "-" & CStr(반), 학년, 반, 교사명, "담임", 비번사용, 비번, 반이름, 본인등록)
        End Sub

        ' 학년이 1~8 범위를 벗어난 행 보정
        ' - 구분='전담'(또는 아이디 '전-'으로 시작) → 학년=7, 반은 기존 7 최댓값+1
        ' - 구분='비교과'/'교직원'(또는 아이디 '비-'로 시작) → 학년=8, 반은 기존 8 최댓값+1
        ' - 현재학년 설정이 1~8 범위 밖이면 현재학반아이디로 매칭되는 학년/반으로 복구
        Private Shared Sub Migrate학반학년0()
            ' Moves rows whose grade lies outside 1–8 into grade 7 or 8, rewrites 담임 sort values,
            ' and repairs an out-of-range 현재학년 setting. Any exception abandons the rest silently,
            ' and updates already run are not undone.
            Try
                Using conn = GetConnection()
                    ' ---- 범위를 벗어난 학년 행 복구 ----
                    Dim badRows As New List(Of Tuple(Of Long, String, String)) ' rowid, 아이디, 구분
                    ' Rows are tracked by rowid because 아이디 may be NULL. They are all read into a
                    ' list first, so the reader is closed before the UPDATEs run on the same
                    ' connection.
                    Using cmd As New SQLiteCommand("SELECT rowid, COALESCE(아이디,''), COALESCE(구분,'') FROM 학반등록 WHERE 학년 < 1 OR 학년 > 8", conn)
                        Using r = cmd.ExecuteReader()
                            While r.Read()
                                badRows.Add(Tuple.Create(Convert.ToInt64(r(0)), r(1).ToString(), r(2).ToString()))
                            End While
                        End Using
                    End Using
                    For Each br In badRows
                        Dim aid = br.Item2
                        Dim gubun = br.Item3
                        ' A row goes to grade 7 when its id starts with "전-" or 구분 is 전담. It goes
                        ' to grade 8 when its id starts with "비-" or 구분 is 비교과 or 교직원. The 7 check
                        ' wins when both apply.
                        Dim isJeon As Boolean = aid.StartsWith("전-") OrElse gubun = "전담"
                        Dim isBi As Boolean = aid.StartsWith("비-") OrElse gubun = "비교과" OrElse gubun = "교직원"
                        ' Out-of-range rows matching neither rule are left exactly as they are.
                        If Not isJeon AndAlso Not isBi Then Continue For

                        Dim 대상학년 As Integer = If(isJeon, 7, 8)
                        ' 대상학년의 기존 최대 반 번호 + 1
                        Dim 다음반 As Integer
                        ' The next class is the highest class of 1 or more in the target grade
                        ' plus 1. Grade 7 with classes 1, 2 and 5 gives 6, and an empty grade
                        ' gives 1. This is queried again on each pass, so two moved rows get 6 and
                        ' then 7.
                        Using cmd As New SQLiteCommand("SELECT COALESCE(MAX(반),0) FROM 학반등록 WHERE 학년=@h AND 반 >= 1", conn)
                            cmd.Parameters.AddWithValue("@h", 대상학년)
                            다음반 = Convert.ToInt32(cmd.ExecuteScalar()) + 1
                        End Using
                        Using cmd As New SQLiteCommand("UPDATE 학반등록 SET 학년=@h, 반=@b, 정렬=@s WHERE rowid=@rid", conn)
                            cmd.Parameters.AddWithValue("@h", 대상학년)
                            cmd.Parameters.AddWithValue("@b", 다음반)
                            ' 정렬 follows the grade*100+class rule, so grade 7 class 6 gets 706.
                            cmd.Parameters.AddWithValue("@s", 대상학년 * 100 + 다음반)
                            cmd.Parameters.AddWithValue("@rid", br.Item1)
                            cmd.ExecuteNonQuery()
                        End Using
                    Next

                    ' ---- 담임 정렬값을 학년*100+반으로 맞춤 ----
                    Using cmd As New SQLiteCommand("UPDATE 학반등록 SET 정렬=학년*100+반 WHERE COALESCE(NULLIF(구분,''),'담임')='담임'", conn)
                        ' Every 담임 row, including those with NULL or empty 구분, gets 정렬 = 학년*100+반,
                        ' e.g. 3-2 becomes 302. Rows of other types keep their own values.
                        cmd.ExecuteNonQuery()
                    End Using

                    ' ---- 현재학년/현재반 → 현재학반아이디와 매칭되는 행으로 복구 ----
                    Dim 현재학년 As Integer = -999
                    ' A missing setting leaves -999 and unparsable text makes TryParse return 0.
                    ' Both fall outside 1–8 and start the repair.
                    Using cmd As New SQLiteCommand("SELECT 값 FROM 설정 WHERE 키='현재학년'", conn)
                        Dim r = cmd.ExecuteScalar()
                        If r IsNot Nothing Then Integer.TryParse(r.ToString(), 현재학년)
                    End Using
                    If 현재학년 < 1 OrElse 현재학년 > 8 Then
                        Dim 현재아이디 As String = ""
                        Using cmd As New SQLiteCommand("SELECT 값 FROM 설정 WHERE 키='현재학반아이디'", conn)
                            Dim r = cmd.ExecuteScalar()
                            현재아이디 = (If(r Is Nothing, "", r.ToString())).Trim()
                        End Using
                        ' The repair runs only when 현재학반아이디 holds a non-blank id. That id is
                        ' matched with the same COALESCE rule used everywhere else in this file.
                        If 현재아이디 <> "" Then
                            Dim 매칭학년 As Integer = 0, 매칭반 As Integer = 0
                            Using cmd As New SQLiteCommand("SELECT 학년, 반 FROM 학반등록 WHERE COALESCE(아이디, 학년 || '-' || 반)=@id", conn)
                                cmd.Parameters.AddWithValue("@id", 현재아이디)
                                Using r = cmd.ExecuteReader()
                                    If r.Read() Then
                                        매칭학년 = Convert.ToInt32(r(0))
                                        매칭반 = Convert.ToInt32(r(1))
                                    End If
                                End Using
                            End Using
                            ' With no matching row the grade stays 0 and nothing is written. A
                            ' match outside 1–8 is also skipped.
                            If 매칭학년 >= 1 AndAlso 매칭학년 <= 8 Then
                                ' Both settings are written as text with the same upsert that
                                ' SetSetting uses, but on this connection.
                                Using cmd As New SQLiteCommand("INSERT OR REPLACE INTO 설정 (키,값,수정일) VALUES ('현재학년',@h,datetime('now','localtime'))", conn)
                                    cmd.Parameters.AddWithValue("@h", 매칭학년.ToString()) : cmd.ExecuteNonQuery()
                                End Using
                                Using cmd As New SQLiteCommand("INSERT OR REPLACE INTO 설정 (키,값,수정일) VALUES ('현재반',@b,datetime('now','localtime'))", conn)
                                    cmd.Parameters.AddWithValue("@b", 매칭반.ToString()) : cmd.ExecuteNonQuery()
                                End Using
                            End If
                        End If
                    End If
                End Using
            Catch
                ' 마이그레이션 실패는 무시 (로컬 DB 보정일 뿐 핵심 로직 아님)
            End Try
        End Sub

        ' 아이디 기준 저장
        ' 신규 아이디면 구분에 따라 학년/반 배정
        '  - 담임: 전달된 학년/반 그대로
        '  - 전담(구분<>"담임"): 학년 7, 반=기존 7 최대+1
        '  - 비교과/교직원(또는 아이디 "비"로 시작): 학년 8, 반=기존 8 최대+1
        Public Shared Sub Save학반ById(아이디 As String, 학년 As Integer, 반 As Integer, 교사명 As String, 구분 As String, 비번사용 As Boolean, 비번 As String, Optional 반이름 As String = Nothing, Optional 본인등록 As Boolean? = Nothing)
            아이디 = (If(아이디, "")).Trim()
            ' A Nothing or blank id falls back to "학년-반", the same key Save학반 and Delete학반 build.
            If 아이디 = "" Then 아이디 = CStr(학년) & "-" & CStr(반)
            구분 = (If(구분, "")).Trim()
            ' A blank 구분 is stored as 담임, matching the default the read queries apply.
            If 구분 = "" Then 구분 = "담임"

            Using conn = GetConnection()
                Dim 학년값 As Integer = 학년
                Dim 반값 As Integer = 반

                ' 1) 기존 아이디 행이 있으면 그 학년/반 유지
                Dim existing As Boolean = False
                ' When the id already exists, its stored grade and class replace the arguments.
                ' The upsert never updates 학년 or 반, so an existing row cannot be moved through
                ' this method.
                Using cmd As New SQLiteCommand("SELECT 학년, 반 FROM 학반등록 WHERE COALESCE(아이디, 학년 || '-' || 반)=@id", conn)
                    cmd.Parameters.AddWithValue("@id", 아이디)
                    Using r = cmd.ExecuteReader()
                        If r.Read() Then
                            학년값 = Convert.ToInt32(r("학년"))
                            반값 = Convert.ToInt32(r("반"))
                            existing = True
                        End If
                    End Using
                End Using

                ' 2) 신규이고 담임이 아니면 고유 학년 배정
                '     - '비교과'/'교직원' 및 아이디 '비'로 시작 → 학년 8
                '     - 그 외 → 학년 7
                '     - 반=해당 학년 기존 최대+1
                If Not existing Then
                    ' Only new rows that are not 담임 get an assigned grade. The grade is 8 when the
                    ' id starts with "비" (the character alone, unlike the migration's "비-") or 구분
                    ' is 비교과 or 교직원. Otherwise it is 7, e.g. 구분 전담 with id "전-1".
                    If 구분 <> "담임" Then
                        Dim 대상학년 As Integer = If(아이디.StartsWith("비") OrElse 구분 = "비교과" OrElse 구분 = "교직원", 8, 7)
                        학년값 = 대상학년
                        ' This MAX takes every class in the grade, not only those of 1 or more. A
                        ' maximum below 1 still gives 1, and a maximum of 3 gives 4.
                        Using cmd As New SQLiteCommand("SELECT COALESCE(MAX(반), 0) FROM 학반등록 WHERE 학년=@h", conn)
                            cmd.Parameters.AddWithValue("@h", 대상학년)
                            Dim 최대반 = Convert.ToInt32(cmd.ExecuteScalar())
                            반값 = If(최대반 >= 1, 최대반 + 1, 1)
                        End Using
                    End If
                End If

                ' 정렬: 학년*100+반
                Dim 정렬값 As Integer = 학년값 * 100 + 반값
                ' Nothing becomes DBNull, so COALESCE(@bn, 반이름) keeps the existing name on update.
                ' An explicit "" overwrites it with an empty name.
                Dim 반이름Val As Object = If(반이름 IsNot Nothing, DirectCast(반이름, Object), DBNull.Value)
                ' 본인등록 has three states. Nothing gives flag 0, which stores 0 on insert and leaves
                ' the column unchanged on update. True gives 1 and 1. False gives 1 and 0,
                ' clearing the value.
                Dim 본인등록Flag As Integer = If(본인등록.HasValue, 1, 0)
                Dim 본인등록Val As Integer = If(본인등록.GetValueOrDefault(False), 1, 0)
                ' ON CONFLICT(아이디) needs a unique index on 아이디. On conflict every listed column is
                ' overwritten except 학년, 반 and the guarded 반이름 and 본인등록.
                Using cmd As New SQLiteCommand("INSERT INTO 학반등록 (학년, 반, 교사명, 비번사용, 비번, 정렬, 아이디, 구분, 반이름, 본인등록, 수정일) " &
                              "VALUES (@h, @b, @t, @pu, @p, @s, @id, @g, @bn, @reg, datetime('now','localtime')) " &
                              "ON CONFLICT(아이디) DO UPDATE SET 교사명=@t, 비번사용=@pu, 비번=@p, 정렬=@s, 구분=@g, " &
                              "반이름=COALESCE(@bn, 반이름), " &
                              "본인등록=CASE WHEN @regSet=1 THEN @reg ELSE 본인등록 END, " &
                              "수정일=datetime('now','localtime')", conn)
                    cmd.Parameters.AddWithValue("@h", 학년값)
                    cmd.Parameters.AddWithValue("@b", 반값)
                    cmd.Parameters.AddWithValue("@t", If(교사명, ""))
                    ' The Boolean is stored as integer 1 or 0.
                    cmd.Parameters.AddWithValue("@pu", If(비번사용, 1, 0))
                    cmd.Parameters.AddWithValue("@p", If(비번, ""))
                    cmd.Parameters.AddWithValue("@s", 정렬값)
                    cmd.Parameters.AddWithValue("@id", 아이디)
                    cmd.Parameters.AddWithValue("@g", 구분)
                    cmd.Parameters.AddWithValue("@bn", 반이름Val)
                    cmd.Parameters.AddWithValue("@reg", 본인등록Val)
                    cmd.Parameters.AddWithValue("@regSet", 본인등록Flag)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub
        Public Shared Sub Delete학반(학년 As Integer, 반 As Integer)
            ' Deletes by the id "학년-반". Rows of other types, whose ids are not of that form, are
            ' not removed by grade and class.
            Delete학반ById(CStr(학년) & "-" & CStr(반))
        End Sub

        Public Shared Sub Delete학반ById(아이디 As String)
            Using conn = GetConnection()
                ' Matching on the COALESCE expression deletes a row by its stored 아이디, or by
                ' "학년-반" when 아이디 is NULL. A Nothing id is treated as "".
                Using cmd As New SQLiteCommand("DELETE FROM 학반등록 WHERE COALESCE(아이디, 학년 || '-' || 반)=@id", conn)
                    cmd.Parameters.AddWithValue("@id", If(아이디, ""))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ' ============================================================
        '  9. 기본시간표 CRUD
        ' ============================================================
        Public Shared Sub Save기본시간표(학년 As Integer, 반 As Integer, 학기 As String, 연도 As String, dt As DataTable)
            ' Uses the same replace-all pattern as Save시수조정, scoped to grade, class, semester and
            ' year. All old rows are deleted, each DataTable row is inserted, and a single commit
            ' follows. An exception rolls back to the previous timetable.
            Using conn = GetConnection()
                Using tran = conn.BeginTransaction()
                    Using cmdDel As New SQLiteCommand("DELETE FROM 기본시간표 WHERE 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도", conn)
                        cmdDel.Parameters.AddWithValue("@학년", 학년)
                        cmdDel.Parameters.AddWithValue("@반", 반)
                        cmdDel.Parameters.AddWithValue("@학기", 학기)
                        cmdDel.Parameters.AddWithValue("@연도", 연도)
                        cmdDel.ExecuteNonQuery()
                    End Using
                    For Each row As DataRow In dt.Rows
                        Using cmd As New SQLiteCommand("INSERT INTO 기본시간표 (학년,반,학기,요일,교시,과목명,연도) " &
                            "VALUES (@학년,@반,@학기,@요일,@교시,@과목명,@연도)", conn)
                            cmd.Parameters.AddWithValue("@학년", 학년)
                            cmd.Parameters.AddWithValue("@반", 반)
                            cmd.Parameters.AddWithValue("@학기", 학기)
                            ' 요일 is bound as text through ToString and 교시 as an integer. A DBNull
                            ' 교시 or a missing 요일, 교시 or 과목명 column throws and cancels the whole
                            ' save.
                            cmd.Parameters.AddWithValue("@요일", row("요일").ToString())
                            cmd.Parameters.AddWithValue("@교시", Convert.ToInt32(row("교시")))
                            cmd.Parameters.AddWithValue("@과목명", row("과목명").ToString())
                            cmd.Parameters.AddWithValue("@연도", 연도)
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    ' An empty DataTable commits only the delete and clears the timetable for that
                    ' scope.
                    tran.Commit()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Read side of Save기본시간표. It returns every column for the scope, ordered by 요일 and then
        ''' 교시, and returns an empty table when nothing was saved.
        ''' </summary>
        Public Shared Function Get기본시간표(학년 As Integer, 반 As Integer, 학기 As String, 연도 As String) As DataTable
            Using conn = GetConnection()
                Dim sql = "SELECT * FROM 기본시간표 WHERE 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도 ORDER BY 요일, 교시"
                Using cmd As New SQLiteCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@반", 반)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Dim dt As New DataTable()
                    Using da As New SQLiteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                    Return dt
                End Using
            End Using
        End Function


    End Class
End Namespace
