' Reads and writes the SQLite tables 교육과정, 교육과정2, 교과고정시간, 주간override, 주간정보 and 주안머리글 with one
' parameterized command per call. Each public database method gets its own connection from
' GetConnection inside a Using block, so no connection or transaction is shared between calls.
' Only the private migration works on a connection handed to it. The save methods are upserts, and
' SQLite accepts an ON CONFLICT target only when it matches a unique constraint. For 교과고정시간 that
' constraint includes 반, which the migration adds, so it must have run before Save교과고정시간Full
' works. Class-scoped reads and deletes treat rows with 반=0 as shared by every class.
Imports System.Data.SQLite

Namespace Data
Partial Public Class EasyEduDb

    ''' <summary>
    ''' Returns the 교육과정 rows for one 학년, 학기, 교과코드 and 연도, ordered by 순번. When nothing matches, the
    ''' caller gets an empty DataTable rather than Nothing.
    ''' </summary>
    Public Shared Function Get교육과정Rows(ByVal 학년 As Integer,
                                           ByVal 학기 As String,
                                           ByVal 교과코드 As String,
                                           ByVal 연도 As String) As DataTable
        Dim dt As New DataTable()
        Using conn As SQLiteConnection = GetConnection()
            Using cmd As New SQLiteCommand(
                "SELECT 순번, 단원명, 차시, 학습주제, 관련영역1, 관련영역2, 관련영역3 " &
                "FROM 교육과정 " &
                "WHERE 학년=@학년 AND 학기=@학기 AND 교과코드=@교과코드 AND 연도=@연도 " &
                "ORDER BY 순번", conn)
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                cmd.Parameters.AddWithValue("@연도", 연도)
                Using da As New SQLiteDataAdapter(cmd)
                    da.Fill(dt)
                End Using
            End Using
        End Using
        Return dt
    End Function

    ''' <summary>
    ''' Copies the 교육과정원본 JSON for the given 출판사 into 교육과정2, but only when 교육과정2 has no usable data
    ''' yet. Returns True only when a row was actually inserted.
    ''' </summary>
    Public Shared Function AutoFill교육과정2FromOriginal(ByVal 학년 As Integer, ByVal 학기 As String,
                                                          ByVal 교과코드 As String, ByVal 교과명 As String,
                                                          ByVal 출판사 As String, ByVal 연도 As String) As Boolean
        Try
            ' Data longer than 100 characters counts as already filled, so nothing is overwritten.
            ' Nothing, or a value of 100 characters or fewer, lets the copy go on.
            Dim existing As String = Get교육과정2(학년, 학기, 교과코드, 연도)
            If existing IsNot Nothing AndAlso existing.Length > 100 Then Return False
            Dim origJson As String = Get교육과정원본(학년, 학기, 교과코드, 출판사, 연도)
            ' A source shorter than 100 characters is treated as unusable. Taken with the check
            ' above, a value of exactly 100 characters passes both tests.
            If origJson Is Nothing OrElse origJson.Length < 100 Then Return False
            Using conn As SQLiteConnection = GetConnection()
                ' INSERT OR IGNORE makes a constraint conflict end in zero affected rows instead
                ' of an error. So an existing row of 100 characters or fewer is left unchanged and
                ' the method returns False.
                Using cmd As New SQLiteCommand(
                    "INSERT OR IGNORE INTO 교육과정2(학년,학기,교과코드,교과명,연도,데이터) VALUES(@학년,@학기,@교과코드,@교과명,@연도,@데이터)", conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                    cmd.Parameters.AddWithValue("@교과명", If(교과명, ""))
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    cmd.Parameters.AddWithValue("@데이터", origJson)
                    Return cmd.ExecuteNonQuery() > 0
                End Using
            End Using
        Catch
            ' Any exception, including one from the two lookups above, turns into False, so
            ' callers cannot tell a failure from a skip.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Works like AutoFill교육과정2FromOriginal, but the caller supplies the JSON. The length check
    ''' runs before any database read, so input under 100 characters costs no query.
    ''' </summary>
    Public Shared Function AutoFill교육과정2FromJson(ByVal 학년 As Integer, ByVal 학기 As String,
                                                      ByVal 교과코드 As String, ByVal 교과명 As String,
                                                      ByVal 연도 As String, ByVal jsonData As String) As Boolean
        Try
            If jsonData Is Nothing OrElse jsonData.Length < 100 Then Return False
            Dim existing As String = Get교육과정2(학년, 학기, 교과코드, 연도)
            If existing IsNot Nothing AndAlso existing.Length > 100 Then Return False
            Using conn As SQLiteConnection = GetConnection()
                Using cmd As New SQLiteCommand(
                    "INSERT OR IGNORE INTO 교육과정2(학년,학기,교과코드,교과명,연도,데이터) VALUES(@학년,@학기,@교과코드,@교과명,@연도,@데이터)", conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                    cmd.Parameters.AddWithValue("@교과명", If(교과명, ""))
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    cmd.Parameters.AddWithValue("@데이터", jsonData)
                    Return cmd.ExecuteNonQuery() > 0
                End Using
            End Using
        Catch
            Return False
        End Try
    End Function

    ' 교과고정시간 테이블 반 스코프 추가
    Private Shared Sub Migrate교과고정시간반스코프(ByVal conn As SQLiteConnection)
        ' Rebuilds 교과고정시간 so it has a 반 column and a unique key that includes 반. Running it again
        ' does nothing, because it returns as soon as the column exists.
        Try
            Dim hasClass As Boolean = False
            Using ci As New SQLiteCommand("PRAGMA table_info(교과고정시간)", conn)
                Using r As SQLiteDataReader = ci.ExecuteReader()
                    While r.Read()
                        If Convert.ToString(r("name")) = "반" Then hasClass = True
                    End While
                End Using
            End Using
            If hasClass Then Return

            ' SQLite does not let an existing UNIQUE constraint be changed in place, so the table
            ' is rebuilt instead: rename, create, copy, drop. The transaction keeps these four
            ' steps together. If any step throws, the transaction is disposed without Commit, the
            ' work is rolled back, and the old table keeps its name.
            Using tx = conn.BeginTransaction()
                Using cmd As New SQLiteCommand("", conn, tx)
                    cmd.CommandText = "ALTER TABLE 교과고정시간 RENAME TO 교과고정시간_구버전"
                    cmd.ExecuteNonQuery()
                    ' The UNIQUE column list must stay identical to the ON CONFLICT target in
                    ' Save교과고정시간Full, or that upsert fails.
                    cmd.CommandText =
                        "CREATE TABLE 교과고정시간 (" &
                        " id INTEGER PRIMARY KEY AUTOINCREMENT," &
                        " 학년 INTEGER NOT NULL, 반 INTEGER NOT NULL DEFAULT 0, 학기 TEXT NOT NULL," &
                        " 연도 TEXT NOT NULL, 날짜 TEXT NOT NULL, 요일 TEXT, 교시 INTEGER NOT NULL," &
                        " 과목 TEXT NOT NULL, 과목코드 TEXT, 단원명 TEXT, 학습내용 TEXT, 순번 INTEGER," &
                        " 수정일 TEXT DEFAULT (datetime('now','localtime'))," &
                        " 차시 TEXT, 쪽수 TEXT, 준비물 TEXT, 평가계획 TEXT," &
                        " 관련영역1 TEXT, 관련영역2 TEXT, 관련영역3 TEXT, 비고 TEXT," &
                        " UNIQUE(학년, 반, 학기, 날짜, 교시, 연도))"
                    cmd.ExecuteNonQuery()
                    ' Every migrated row gets 반=0, the shared value that the class filters
                    ' elsewhere always include. Old rows therefore stay visible to every class.
                    cmd.CommandText =
                        "INSERT INTO 교과고정시간 (학년,반,학기,연도,날짜,요일,교시,과목,과목코드,단원명,학습내용,순번,수정일," &
                        "차시,쪽수,준비물,평가계획,관련영역1,관련영역2,관련영역3,비고) " &
                        "SELECT 학년,0,학기,연도,날짜,요일,교시,과목,과목코드,단원명,학습내용,순번,수정일," &
                        "차시,쪽수,준비물,평가계획,관련영역1,관련영역2,관련영역3,비고 FROM 교과고정시간_구버전"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "DROP TABLE 교과고정시간_구버전"
                    cmd.ExecuteNonQuery()
                End Using
                tx.Commit()
            End Using
        Catch ex As Exception
            ' Errors are only written to the debug output and never rethrown, so a failed
            ' migration leaves the old schema in place without telling the caller.
            Debug.WriteLine("Migrate교과고정시간반스코프: " & ex.Message)
        End Try
    End Sub

    ' ── 교과고정시간 CRUD ──

    ''' <summary>
    ''' 단원코드·과목코드 값을 전담키("월.일|교시")의 한 쪽 꼴로 맞춘다: 날짜는 "3.5"(0 없이),
    ''' 숫자(교시)는 "3", 그 밖은 앞뒤 공백만 뺀 그대로.
    ''' </summary>
    Public Shared Function 뒤단원정규화코드(ByVal code As String) As String
        ' The "교시" suffix is stripped before parsing, so " 5교시 " becomes "5". Nothing is treated
        ' as an empty string.
        Dim s As String = If(code, "").Replace("교시", "").Trim()
        Dim n As Integer, d As DateTime
        ' The integer test runs first, so a bare number such as "03" returns "3" and is never read
        ' as a date.
        If Integer.TryParse(s, n) Then Return n.ToString()
        ' Dots are turned into dashes so DateTime.TryParse can read month-day text. Whether that
        ' text parses depends on the current culture. A parsed value yields month and day without
        ' leading zeros, and the year is dropped.
        If DateTime.TryParse(s.Replace(".", "-"), d) Then Return d.Month & "." & d.Day
        Return s
    End Function

    Public Shared Sub Save교과고정시간(ByVal 학년 As Integer, ByVal 학기 As String, ByVal 연도 As String,
                                       ByVal 날짜 As String, ByVal 요일 As String, ByVal 교시 As Integer,
                                       ByVal 과목 As String, ByVal 과목코드 As String,
                                       ByVal 단원명 As String, ByVal 학습내용 As String,
                                       ByVal 순번 As Integer, Optional ByVal 반 As Integer = 0)
        ' The eight detail fields go in as empty strings. Because the upsert overwrites every
        ' column, calling this short form on an existing slot also clears that slot's 차시, 쪽수, 준비물,
        ' 평가계획, 관련영역1–3 and 비고.
        Save교과고정시간Full(학년, 학기, 연도, 날짜, 요일, 교시, 과목, 과목코드, 단원명, 학습내용, 순번,
                             "", "", "", "", "", "", "", "", 반)
    End Sub

    Public Shared Sub Save교과고정시간Full(ByVal 학년 As Integer, ByVal 학기 As String, ByVal 연도 As String,
                                            ByVal 날짜 As String, ByVal 요일 As String, ByVal 교시 As Integer,
                                            ByVal 과목 As String, ByVal 과목코드 As String,
                                            ByVal 단원명 As String, ByVal 학습내용 As String,
                                            ByVal 순번 As Integer, ByVal 차시 As String, ByVal 쪽수 As String,
                                            ByVal 준비물 As String, ByVal 평가계획 As String,
                                            ByVal 관련영역1 As String, ByVal 관련영역2 As String,
                                            ByVal 관련영역3 As String, ByVal 비고 As String,
                                            Optional ByVal 반 As Integer = 0)
        Using conn As SQLiteConnection = GetConnection()
            ' The insert-or-update is keyed on 학년, 반, 학기, 날짜, 교시 and 연도. A second save to the same
            ' slot for the same 반 replaces the fields, and 수정일 is refreshed on both the insert and
            ' the update path. A save with 반=2 does not touch the shared 반=0 row for that slot; it
            ' creates a separate row.
            Dim sql = "INSERT INTO 교과고정시간 (학년,반,학기,연도,날짜,요일,교시,과목,과목코드,단원명,학습내용,순번," &
                      "차시,쪽수,준비물,평가계획,관련영역1,관련영역2,관련영역3,비고,수정일) " &
                      "VALUES (@학년,@반,@학기,@연도,@날짜,@요일,@교시,@과목,@과목코드,@단원명,@학습내용,@순번," &
                      "@차시,@쪽수,@준비물,@평가계획,@관련영역1,@관련영역2,@관련영역3,@비고,datetime('now','localtime')) " &
                      "ON CONFLICT(학년,반,학기,날짜,교시,연도) DO UPDATE SET " &
                      "요일=@요일,과목=@과목,과목코드=@과목코드,단원명=@단원명,학습내용=@학습내용,순번=@순번," &
                      "차시=@차시,쪽수=@쪽수,준비물=@준비물,평가계획=@평가계획," &
                      "관련영역1=@관련영역1,관련영역2=@관련영역2,관련영역3=@관련영역3,비고=@비고," &
                      "수정일=datetime('now','localtime')"
            Using cmd As New SQLiteCommand(sql, conn)
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@반", 반)
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@연도", 연도)
                cmd.Parameters.AddWithValue("@날짜", 날짜)
                ' The optional text fields are stored as empty strings instead of NULL. 학기, 연도, 날짜
                ' and 과목 are passed through as given.
                cmd.Parameters.AddWithValue("@요일", If(요일, ""))
                cmd.Parameters.AddWithValue("@교시", 교시)
                cmd.Parameters.AddWithValue("@과목", 과목)
                cmd.Parameters.AddWithValue("@과목코드", If(과목코드, ""))
                cmd.Parameters.AddWithValue("@단원명", If(단원명, ""))
                cmd.Parameters.AddWithValue("@학습내용", If(학습내용, ""))
                cmd.Parameters.AddWithValue("@순번", 순번)
                cmd.Parameters.AddWithValue("@차시", If(차시, ""))
                cmd.Parameters.AddWithValue("@쪽수", If(쪽수, ""))
                cmd.Parameters.AddWithValue("@준비물", If(준비물, ""))
                cmd.Parameters.AddWithValue("@평가계획", If(평가계획, ""))
                cmd.Parameters.AddWithValue("@관련영역1", If(관련영역1, ""))
                cmd.Parameters.AddWithValue("@관련영역2", If(관련영역2, ""))
                cmd.Parameters.AddWithValue("@관련영역3", If(관련영역3, ""))
                cmd.Parameters.AddWithValue("@비고", If(비고, ""))
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' 날짜·교시가 같고 양쪽 모두 통/바/슬/즐인 레코드의 과목을 맞춰 준다.
    ' 방아쇠 row(현재 저장된 row)는 건드리지 않고, 상대편 row(과목코드<>트리거값)를 갱신.
    ' 트리거값('통'/'바'/'슬'/'즐')은 방아쇠의 과목코드로 넘긴다.
    Public Shared Function Update교과고정시간과목If통(ByVal 학년 As Integer, ByVal 학기 As String,
                                                       ByVal 연도 As String, ByVal 날짜 As String,
                                                       ByVal 교시 As Integer, ByVal 과목 As String,
                                                       ByVal 과목코드 As String) As Integer
        Using conn As SQLiteConnection = GetConnection()
            ' Only rows coded 통, 바, 슬 or 즐 at the same slot change, and the triggering row is
            ' excluded because its code equals @과목코드. Afterwards both rows carry the trigger's 과목
            ' and 과목코드. For example, with trigger 바, a 통 row at that slot becomes 바. There is no 반
            ' filter, so matching rows of every class change. Returns the number of rows updated.
            Using cmd As New SQLiteCommand(
                "UPDATE 교과고정시간 SET 과목=@과목, 과목코드=@과목코드, 수정일=datetime('now','localtime') " &
                "WHERE 학년=@학년 AND 학기=@학기 AND 연도=@연도 AND 날짜=@날짜 AND 교시=@교시 " &
                "AND 과목코드 IN ('통','바','슬','즐') AND 과목코드<>@과목코드", conn)
                cmd.Parameters.AddWithValue("@과목", 과목)
                cmd.Parameters.AddWithValue("@과목코드", 과목코드)
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@연도", 연도)
                cmd.Parameters.AddWithValue("@날짜", 날짜)
                cmd.Parameters.AddWithValue("@교시", 교시)
                Return cmd.ExecuteNonQuery()
            End Using
        End Using
    End Function

    Public Shared Function Delete교과고정시간(ByVal 학년 As Integer, ByVal 학기 As String,
                                               ByVal 연도 As String, ByVal 날짜 As String,
                                               ByVal 교시 As Integer, Optional ByVal 반 As Integer = -1) As Integer
        ' When the environment variable EASYEDU_FIXDEL is "1", each call appends a time stamp, the
        ' slot and the current stack trace to fixdel.log in the application folder. Any write
        ' error is swallowed, so the delete always runs.
        If Environment.GetEnvironmentVariable("EASYEDU_FIXDEL") = "1" Then
            Try
                System.IO.File.AppendAllText(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fixdel.log"),
                    DateTime.Now.ToString("HH:mm:ss ") & "Delete교과고정시간 " & 학년 & "학년 " & 날짜 & "-" & 교시 &
                    Environment.NewLine & Environment.StackTrace & Environment.NewLine)
            Catch
            End Try
        End If
        Using conn As SQLiteConnection = GetConnection()
            Dim sql = "DELETE FROM 교과고정시간 WHERE 학년=@학년 AND 학기=@학기 AND 연도=@연도 AND 날짜=@날짜 AND 교시=@교시"
            ' 반 of -1 removes the slot for every class. 반 of 0 or more removes that class's row
            ' plus the shared 반=0 row. With 반=2, rows with 반 0 and 2 go, but 반 3 stays. With 반=0,
            ' only the shared row goes.
            If 반 >= 0 Then sql &= " AND (반=0 OR 반=@반)"
            Using cmd As New SQLiteCommand(sql, conn)
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@연도", 연도)
                cmd.Parameters.AddWithValue("@날짜", 날짜)
                cmd.Parameters.AddWithValue("@교시", 교시)
                If 반 >= 0 Then cmd.Parameters.AddWithValue("@반", 반)
                Return cmd.ExecuteNonQuery()
            End Using
        End Using
    End Function

    Public Shared Function Delete교과고정시간ByDate(ByVal 학년 As Integer, ByVal 날짜 As String,
                                                      ByVal 교시 As Integer) As Integer
        ' Uses the same optional trace log as Delete교과고정시간.
        If Environment.GetEnvironmentVariable("EASYEDU_FIXDEL") = "1" Then
            Try
                System.IO.File.AppendAllText(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fixdel.log"),
                    DateTime.Now.ToString("HH:mm:ss ") & "Delete교과고정시간ByDate " & 학년 & "학년 " & 날짜 & "-" & 교시 &
                    Environment.NewLine & Environment.StackTrace & Environment.NewLine)
            Catch
            End Try
        End If
        Using conn As SQLiteConnection = GetConnection()
            ' Matches only on 학년, 날짜 and 교시, so rows for that date and period are removed across
            ' every 학기, 연도 and 반.
            Using cmd As New SQLiteCommand("DELETE FROM 교과고정시간 WHERE 학년=@학년 AND 날짜=@날짜 AND 교시=@교시", conn)
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@날짜", 날짜)
                cmd.Parameters.AddWithValue("@교시", 교시)
                Return cmd.ExecuteNonQuery()
            End Using
        End Using
    End Function

    Public Shared Function Get교과고정시간(ByVal 학년 As Integer, ByVal 학기 As String,
                                            ByVal 연도 As String, Optional ByVal 반 As Integer = -1) As DataTable
        Using conn As SQLiteConnection = GetConnection()
            ' When 반 is 0 or more, the result holds the shared 반=0 rows plus that class's rows.
            ' When 반 is -1, it holds every class.
            Dim sql = "SELECT * FROM 교과고정시간 WHERE 학년=@학년 AND 학기=@학기 AND 연도=@연도"
            If 반 >= 0 Then sql &= " AND (반=0 OR 반=@반)"
            ' 날짜 is sorted as stored text. When a slot has both a shared row and a class row, the
            ' 반=0 row comes first.
            sql &= " ORDER BY 날짜, 교시, 반"
            Using cmd As New SQLiteCommand(sql, conn)
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@연도", 연도)
                If 반 >= 0 Then cmd.Parameters.AddWithValue("@반", 반)
                Dim dt As New DataTable()
                Using da As New SQLiteDataAdapter(cmd)
                    da.Fill(dt)
                End Using
                Return dt
            End Using
        End Using
    End Function

    Public Shared Function Get교과고정시간BySubject(ByVal 학년 As Integer, ByVal 학기 As String,
                                                     ByVal 연도 As String, ByVal 과목코드 As String,
                                                     Optional ByVal 반 As Integer = -1) As DataTable
        Using conn As SQLiteConnection = GetConnection()
            ' Uses the same class scoping and ordering as Get교과고정시간, narrowed to one 과목코드.
            Dim sql = "SELECT * FROM 교과고정시간 WHERE 학년=@학년 AND 학기=@학기 AND 연도=@연도 AND 과목코드=@과목코드"
            If 반 >= 0 Then sql &= " AND (반=0 OR 반=@반)"
            sql &= " ORDER BY 날짜, 교시, 반"
            Using cmd As New SQLiteCommand(sql, conn)
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@연도", 연도)
                cmd.Parameters.AddWithValue("@과목코드", 과목코드)
                If 반 >= 0 Then cmd.Parameters.AddWithValue("@반", 반)
                Dim dt As New DataTable()
                Using da As New SQLiteDataAdapter(cmd)
                    da.Fill(dt)
                End Using
                Return dt
            End Using
        End Using
    End Function

    Public Shared Function Delete교과고정시간ThisBan(ByVal 학년 As Integer, ByVal 학기 As String,
                                                      ByVal 연도 As String, ByVal 날짜 As String,
                                                      ByVal 교시 As Integer, ByVal 반 As Integer) As Integer
        Using conn As SQLiteConnection = GetConnection()
            ' Unlike Delete교과고정시간, this removes only the row whose 반 equals the given value
            ' exactly. A shared 반=0 row is kept unless 반 is 0.
            Using cmd As New SQLiteCommand(
                "DELETE FROM 교과고정시간 WHERE 학년=@학년 AND 학기=@학기 AND 연도=@연도 AND 날짜=@날짜 AND 교시=@교시 AND 반=@반", conn)
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@연도", 연도)
                cmd.Parameters.AddWithValue("@날짜", 날짜)
                cmd.Parameters.AddWithValue("@교시", 교시)
                cmd.Parameters.AddWithValue("@반", 반)
                Return cmd.ExecuteNonQuery()
            End Using
        End Using
    End Function

    Public Shared Sub Delete교과고정시간BySeq(ByVal 학년 As Integer, ByVal 학기 As String,
                                                ByVal 연도 As String, ByVal 과목코드 As String,
                                                ByVal 순번 As Integer)
        Using conn As SQLiteConnection = GetConnection()
            ' Removes every row with this 과목코드 and 순번 for the 학년, 학기 and 연도, whatever its date,
            ' period or 반.
            Using cmd As New SQLiteCommand(
                "DELETE FROM 교과고정시간 WHERE 학년=@학년 AND 학기=@학기 AND 연도=@연도 AND 과목코드=@과목코드 AND 순번=@순번", conn)
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@연도", 연도)
                cmd.Parameters.AddWithValue("@과목코드", 과목코드)
                cmd.Parameters.AddWithValue("@순번", 순번)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' ── 주간override CRUD ──

    Public Shared Sub Save주간override(ByVal 학년 As Integer, ByVal 반 As Integer, ByVal 학기 As String,
                                        ByVal 연도 As String, ByVal 주차 As Integer,
                                        ByVal 요일 As String, ByVal 교시 As Integer,
                                        ByVal 과목 As String, ByVal 과목코드 As String,
                                        ByVal 단원명 As String, ByVal 학습내용 As String,
                                        ByVal 차시 As String, ByVal 쪽수 As String,
                                        ByVal 준비물 As String, ByVal 비고 As String,
                                        ByVal 비움 As Boolean)
        Using conn As SQLiteConnection = GetConnection()
            ' The upsert is keyed on 학년, 반, 학기, 연도, 주차, 요일 and 교시, so each cell of one class's
            ' week holds at most one override. A second save replaces every field and 수정일.
            Dim sql = "INSERT INTO 주간override (학년,반,학기,연도,주차,요일,교시,과목,과목코드," &
                      "단원명,학습내용,차시,쪽수,준비물,비고,비움,수정일) " &
                      "VALUES (@학년,@반,@학기,@연도,@주차,@요일,@교시,@과목,@과목코드," &
                      "@단원명,@학습내용,@차시,@쪽수,@준비물,@비고,@비움,datetime('now','localtime')) " &
                      "ON CONFLICT(학년,반,학기,연도,주차,요일,교시) DO UPDATE SET " &
                      "과목=@과목,과목코드=@과목코드,단원명=@단원명,학습내용=@학습내용," &
                      "차시=@차시,쪽수=@쪽수,준비물=@준비물,비고=@비고,비움=@비움," &
                      "수정일=datetime('now','localtime')"
            Using cmd As New SQLiteCommand(sql, conn)
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@반", 반)
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@연도", 연도)
                cmd.Parameters.AddWithValue("@주차", 주차)
                ' 요일 is part of the key. A Nothing weekday is stored as an empty string, and
                ' Delete주간override maps it the same way so it finds the row.
                cmd.Parameters.AddWithValue("@요일", If(요일, ""))
                cmd.Parameters.AddWithValue("@교시", 교시)
                cmd.Parameters.AddWithValue("@과목", If(과목, ""))
                cmd.Parameters.AddWithValue("@과목코드", If(과목코드, ""))
                cmd.Parameters.AddWithValue("@단원명", If(단원명, ""))
                cmd.Parameters.AddWithValue("@학습내용", If(학습내용, ""))
                cmd.Parameters.AddWithValue("@차시", If(차시, ""))
                cmd.Parameters.AddWithValue("@쪽수", If(쪽수, ""))
                cmd.Parameters.AddWithValue("@준비물", If(준비물, ""))
                cmd.Parameters.AddWithValue("@비고", If(비고, ""))
                ' 비움 is stored as the integer 1 or 0, not as a Boolean.
                cmd.Parameters.AddWithValue("@비움", If(비움, 1, 0))
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Shared Function Get주간override(ByVal 학년 As Integer, ByVal 반 As Integer,
                                             ByVal 학기 As String, ByVal 연도 As String,
                                             ByVal 주차 As Integer) As DataTable
        Using conn As SQLiteConnection = GetConnection()
            ' Rows are sorted by 요일 as text, then by 교시, so the weekday order follows character
            ' order rather than calendar order.
            Using cmd As New SQLiteCommand(
                "SELECT * FROM 주간override WHERE 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도 AND 주차=@주차 " &
                "ORDER BY 요일, 교시", conn)
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@반", 반)
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@연도", 연도)
                cmd.Parameters.AddWithValue("@주차", 주차)
                Dim dt As New DataTable()
                Using da As New SQLiteDataAdapter(cmd)
                    da.Fill(dt)
                End Using
                Return dt
            End Using
        End Using
    End Function

    Public Shared Sub Delete주간override(ByVal 학년 As Integer, ByVal 반 As Integer,
                                          ByVal 학기 As String, ByVal 연도 As String,
                                          ByVal 주차 As Integer, ByVal 요일 As String,
                                          ByVal 교시 As Integer)
        ' Removes a single cell of one class's week, keyed the same way as the upsert in
        ' Save주간override.
        Using conn As SQLiteConnection = GetConnection()
            Using cmd As New SQLiteCommand(
                "DELETE FROM 주간override WHERE 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도 AND 주차=@주차 AND 요일=@요일 AND 교시=@교시", conn)
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@반", 반)
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@연도", 연도)
                cmd.Parameters.AddWithValue("@주차", 주차)
                cmd.Parameters.AddWithValue("@요일", If(요일, ""))
                cmd.Parameters.AddWithValue("@교시", 교시)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Shared Sub Delete주간override주차(ByVal 학년 As Integer, ByVal 반 As Integer,
                                               ByVal 학기 As String, ByVal 연도 As String,
                                               ByVal 주차 As Integer)
        Using conn As SQLiteConnection = GetConnection()
            ' Removes every override of one class for the whole 주차.
            Using cmd As New SQLiteCommand(
                "DELETE FROM 주간override WHERE 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도 AND 주차=@주차", conn)
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@반", 반)
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@연도", 연도)
                cmd.Parameters.AddWithValue("@주차", 주차)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' ── 주간정보 ──
    Public Shared Function Get주간정보(ByVal 학년 As Integer, ByVal 반 As Integer,
                                        ByVal 학기 As String, ByVal 연도 As String,
                                        ByVal 주차 As Integer) As DataRow
        Using conn As SQLiteConnection = GetConnection()
            ' Save주간정보 upserts on these same five columns, so at most one row is expected. The
            ' first row is returned, or Nothing when the week has none yet.
            Using cmd As New SQLiteCommand(
                "SELECT * FROM 주간정보 WHERE 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도 AND 주차=@주차", conn)
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@반", 반)
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@연도", 연도)
                cmd.Parameters.AddWithValue("@주차", 주차)
                Dim dt As New DataTable()
                Using da As New SQLiteDataAdapter(cmd)
                    da.Fill(dt)
                End Using
                If dt.Rows.Count > 0 Then Return dt.Rows(0)
                Return Nothing
            End Using
        End Using
    End Function

    Public Shared Sub Save주간정보(ByVal 학년 As Integer, ByVal 반 As Integer,
                                    ByVal 학기 As String, ByVal 연도 As String,
                                    ByVal 주차 As Integer, ByVal 가정통신 As String,
                                    ByVal 속담 As String, ByVal 한자 As String,
                                    ByVal 비고 As String, ByVal 나의다짐 As String,
                                    Optional ByVal 퀴즈 As String = "")
        Using conn As SQLiteConnection = GetConnection()
            ' On conflict with the same 학년, 반, 학기, 연도 and 주차, all six text fields are overwritten.
            ' A caller that leaves out 퀴즈 therefore clears any stored quiz to an empty string.
            Dim sql = "INSERT INTO 주간정보 (학년,반,학기,연도,주차," &
                      "가정통신,속담,한자,비고,나의다짐,퀴즈,수정일) " &
                      "VALUES (@학년,@반,@학기,@연도,@주차," &
                      "@가정통신,@속담,@한자,@비고,@나의다짐,@퀴즈,datetime('now','localtime')) " &
                      "ON CONFLICT(학년,반,학기,연도,주차) DO UPDATE SET " &
                      "가정통신=@가정통신, 속담=@속담, 한자=@한자, 비고=@비고, 나의다짐=@나의다짐, 퀴즈=@퀴즈, 수정일=datetime('now','localtime')"
            Using cmd As New SQLiteCommand(sql, conn)
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@반", 반)
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@연도", 연도)
                cmd.Parameters.AddWithValue("@주차", 주차)
                cmd.Parameters.AddWithValue("@가정통신", If(가정통신, ""))
                cmd.Parameters.AddWithValue("@속담", If(속담, ""))
                cmd.Parameters.AddWithValue("@한자", If(한자, ""))
                cmd.Parameters.AddWithValue("@비고", If(비고, ""))
                cmd.Parameters.AddWithValue("@나의다짐", If(나의다짐, ""))
                cmd.Parameters.AddWithValue("@퀴즈", If(퀴즈, ""))
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' ── 주안머리글 ──

    Public Shared Function Get주안머리글(ByVal 학년 As Integer, ByVal 반 As Integer,
                                            ByVal 연도 As String) As DataRow
        ' One row per 학년, 반 and 연도, with no 학기. Returns Nothing when no header has been saved.
        Using conn As SQLiteConnection = GetConnection()
            Using cmd As New SQLiteCommand(
                "SELECT * FROM 주안머리글 WHERE 학년=@학년 AND 반=@반 AND 연도=@연도", conn)
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@반", 반)
                cmd.Parameters.AddWithValue("@연도", 연도)
                Dim dt As New DataTable()
                Using da As New SQLiteDataAdapter(cmd)
                    da.Fill(dt)
                End Using
                If dt.Rows.Count > 0 Then Return dt.Rows(0)
                Return Nothing
            End Using
        End Using
    End Function

    Public Shared Sub Save주안머리글(ByVal 학년 As Integer, ByVal 반 As Integer, ByVal 연도 As String,
                                       ByVal 학교명 As String, ByVal 담임이름 As String, ByVal 결재형식 As String,
                                       Optional ByVal 머리그림 As String = "")
        Using conn As SQLiteConnection = GetConnection()
            ' The upsert key is 학년, 반 and 연도, so both semesters of a year share one header row,
            ' and every save replaces all four fields.
            Dim sql = "INSERT INTO 주안머리글 (학년,반,연도,학교명,담임이름,결재형식,머리그림,수정일) " &
                      "VALUES (@학년,@반,@연도,@학교명,@담임이름,@결재형식,@머리그림,datetime('now','localtime')) " &
                      "ON CONFLICT(학년,반,연도) DO UPDATE SET " &
                      "학교명=@학교명, 담임이름=@담임이름, 결재형식=@결재형식, 머리그림=@머리그림, 수정일=datetime('now','localtime')"
            Using cmd As New SQLiteCommand(sql, conn)
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@반", 반)
                cmd.Parameters.AddWithValue("@연도", 연도)
                cmd.Parameters.AddWithValue("@학교명", If(학교명, ""))
                cmd.Parameters.AddWithValue("@담임이름", If(담임이름, ""))
                ' A Nothing 결재형식 is stored as "담임", while the other text fields fall back to an
                ' empty string.
                cmd.Parameters.AddWithValue("@결재형식", If(결재형식, "담임"))
                cmd.Parameters.AddWithValue("@머리그림", If(머리그림, ""))
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

End Class
End Namespace
