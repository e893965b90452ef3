' Reads and writes four SQLite tables: per-teacher weekly lesson-progress cells in 전담주간진도, the
' school's room list in 학교특별실, the 주간부록 entry pool, and class 가정통신 text from 주간정보. 주간부록 goes
' through GetMasterConnection and the others through GetConnection. Each method opens its own
' connection, runs parameterized commands and disposes the connection before returning, so no
' state is kept between calls apart from the database. The 전담주간진도 methods first call
' EnsureTable전담주간진도, which creates and migrates that table on demand. The room readers reseed
' defaults when the table is empty, and 주간부록 readers select by type, at random, or by rotating
' through entries by week number.
Imports System.Data.SQLite

Namespace Data
Partial Public Class EasyEduDb

    ' ============================================================
    '  전담주간진도 (Specialist Weekly Progress)
    ' ============================================================

    ''' <summary>전담 주간 진도 전체 주차 로드 (개별 주차 목록)</summary>
    Public Shared Function Get전담주간진도전체(교사명 As String, 학년 As Integer, 반 As Integer,
                                 학기 As String, 연도 As String) As DataTable
        ' Each access opens a fresh connection and runs EnsureTable전담주간진도 on it first, so the
        ' table and its later columns exist before the SELECT, even on a new database.
        Using conn = GetConnection()
            EnsureTable전담주간진도(conn)
            ' Returns every week's cells for one teacher, grade, class, semester and year; 요일 is a
            ' TEXT column, so within a week rows sort by its string value, then by 교시.
            Using cmd As New SQLiteCommand("SELECT * FROM 전담주간진도 " &
                "WHERE 교사명=@교사명 AND 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도 " &
                "ORDER BY 주차, 요일, 교시", conn)
                ' A null 교사명 is sent as an empty string because the column is NOT NULL and rows
                ' are keyed that way.
                cmd.Parameters.AddWithValue("@교사명", If(교사명, ""))
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@반", 반)
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@연도", 연도)
                Dim dt As New DataTable()
                ' SELECT * lets Fill build the columns from the live table, so results include the
                ' migrated 원본과목, 참고자료 and 관련영역 columns when present.
                Using da As New SQLiteDataAdapter(cmd) : da.Fill(dt) : End Using
                Return dt
            End Using
        End Using
    End Function

    ''' <summary>전담 주간 진도 로드 (특정 주차)</summary>
    Public Shared Function Get전담주간진도(교사명 As String, 학년 As Integer, 반 As Integer,
                                 학기 As String, 연도 As String, 주차 As Integer) As DataTable
        Using conn = GetConnection()
            EnsureTable전담주간진도(conn)
            ' Same filter as the full load plus 주차, so the result is one week's cells ordered by
            ' 요일 text and then 교시.
            Using cmd As New SQLiteCommand("SELECT * FROM 전담주간진도 " &
                "WHERE 교사명=@교사명 AND 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도 AND 주차=@주차 " &
                "ORDER BY 요일, 교시", conn)
                cmd.Parameters.AddWithValue("@교사명", If(교사명, ""))
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@반", 반)
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@연도", 연도)
                cmd.Parameters.AddWithValue("@주차", 주차)
                Dim dt As New DataTable()
                Using da As New SQLiteDataAdapter(cmd) : da.Fill(dt) : End Using
                Return dt
            End Using
        End Using
    End Function

    ''' <summary>전담 주간 진도 주차 전체 삭제</summary>
    Public Shared Sub Delete전담주간진도주차(교사명 As String, 학년 As Integer, 반 As Integer,
                                     학기 As String, 연도 As String, 주차 As Integer)
        Using conn = GetConnection()
            EnsureTable전담주간진도(conn)
            ' Removes every 요일/교시 cell of one week; a week with no rows simply affects zero rows.
            Using cmd As New SQLiteCommand("DELETE FROM 전담주간진도 " &
                "WHERE 교사명=@교사명 AND 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도 AND 주차=@주차", conn)
                cmd.Parameters.AddWithValue("@교사명", If(교사명, ""))
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@반", 반)
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@연도", 연도)
                cmd.Parameters.AddWithValue("@주차", 주차)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>전담 주간진도 셀 1건 삭제 (주차+요일+교시)</summary>
    Public Shared Sub Delete전담주간진도셀(교사명 As String, 학년 As Integer, 반 As Integer,
                                      학기 As String, 연도 As String, 주차 As Integer, 요일 As String, 교시 As Integer)
        Using conn = GetConnection()
            EnsureTable전담주간진도(conn)
            ' The WHERE clause names all eight primary-key columns, so at most one cell is
            ' removed; a null 요일 becomes an empty string, like 교사명.
            Using cmd As New SQLiteCommand("DELETE FROM 전담주간진도 " &
                "WHERE 교사명=@교사명 AND 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도 AND 주차=@주차 AND 요일=@요일 AND 교시=@교시", conn)
                cmd.Parameters.AddWithValue("@교사명", If(교사명, ""))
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

    ''' <summary>전담 주간 진도 전체 삭제 (교사+학년+반+학기+연도)</summary>
    Public Shared Sub Delete전담주간진도전체(교사명 As String, 학년 As Integer, 반 As Integer,
                                      학기 As String, 연도 As String)
        Using conn = GetConnection()
            EnsureTable전담주간진도(conn)
            ' Drops all weeks for this teacher/grade/class/semester/year combination, leaving
            ' other classes and years untouched.
            Using cmd As New SQLiteCommand("DELETE FROM 전담주간진도 " &
                "WHERE 교사명=@교사명 AND 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도", conn)
                cmd.Parameters.AddWithValue("@교사명", If(교사명, ""))
                cmd.Parameters.AddWithValue("@학년", 학년)
                cmd.Parameters.AddWithValue("@반", 반)
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@연도", 연도)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Creates 전담주간진도 and adds its later columns; the primary key over the eight identifying
    ''' columns makes each teacher/grade/class/semester/year/week/day/period cell unique.
    ''' </summary>
    Private Shared Sub EnsureTable전담주간진도(conn As SQLiteConnection)
        Try
            ' CREATE IF NOT EXISTS (학년/반/학기 필드 포함)
            Using cmd As New SQLiteCommand("CREATE TABLE IF NOT EXISTS 전담주간진도 (" &
                "교사명 TEXT NOT NULL, " &
                "학년 INTEGER NOT NULL, " &
                "반 INTEGER NOT NULL, " &
                "학기 TEXT NOT NULL, " &
                "연도 TEXT NOT NULL, " &
                "주차 INTEGER NOT NULL, " &
                "요일 TEXT NOT NULL, " &
                "교시 INTEGER NOT NULL, " &
                "과목 TEXT DEFAULT '', " &
                "과목코드 TEXT DEFAULT '', " &
                "학반 TEXT DEFAULT '', " &
                "단원명 TEXT DEFAULT '', " &
                "학습내용 TEXT DEFAULT '', " &
                "차시 TEXT DEFAULT '', " &
                "쪽수 TEXT DEFAULT '', " &
                "준비물 TEXT DEFAULT '', " &
                "비고 TEXT DEFAULT '', " &
                "비움 INTEGER DEFAULT 0, " &
                "수정일 TEXT, " &
                "PRIMARY KEY(교사명,학년,반,학기,연도,주차,요일,교시))", conn)
                ' CREATE TABLE IF NOT EXISTS leaves an existing table and its rows as they are, so
                ' repeating it on every call does not touch stored data.
                cmd.ExecuteNonQuery()
            End Using
            ' 마이그레이션 시도 (이미 있으면 무시) — 원본과목 + 참고자료 + 관련영역
            Try
                ' The CREATE statement lacks 원본과목, 참고자료 and 관련영역, so these ALTERs add them to both
                ' new and older tables; once a column exists, ADD COLUMN raises an error, which
                ' the empty Catch discards.
                Using alterCmd As New SQLiteCommand("ALTER TABLE 전담주간진도 ADD COLUMN 원본과목 TEXT DEFAULT ''", conn)
                    alterCmd.ExecuteNonQuery()
                End Using
            Catch
            End Try
            ' Each ALTER has its own Try, so an error on one column, for instance because it
            ' already exists, does not skip the following ones.
            Try
                Using alterCmd2 As New SQLiteCommand("ALTER TABLE 전담주간진도 ADD COLUMN 참고자료 TEXT DEFAULT ''", conn)
                    alterCmd2.ExecuteNonQuery()
                End Using
            Catch
            End Try
            Try
                Using alterCmd3 As New SQLiteCommand("ALTER TABLE 전담주간진도 ADD COLUMN 관련영역 TEXT DEFAULT ''", conn)
                    alterCmd3.ExecuteNonQuery()
                End Using
            Catch
            End Try
        Catch
        End Try
    End Sub

    ' ============================================================
    '  학교 특별실 (School Special Rooms)
    ' ============================================================

    Public Shared Function Get학교특별실() As List(Of String)
        Dim list As New List(Of String)
        Using conn = GetConnection()
            ' Reads only 이름 in 순번 order; this method calls no table-creation helper and relies on
            ' 학교특별실 existing.
            Using cmd As New SQLiteCommand("SELECT 이름 FROM 학교특별실 ORDER BY 순번", conn)
                Using rdr = cmd.ExecuteReader()
                    While rdr.Read()
                        list.Add(rdr.GetString(0))
                    End While
                End Using
            End Using
        End Using
        ' An empty table triggers seeding of the default rooms and a second read through this same
        ' method, so callers get the default list on first use instead of nothing.
        If list.Count = 0 Then
            Seed학교특별실Default()
            Return Get학교특별실()
        End If
        Return list
    End Function

    Public Shared Sub Seed학교특별실Default()
        ' Ten default names are stored with 순번 1 to 10 in array order, e.g. defaults(0) becomes 순번
        ' 1.
        Dim defaults() As String = {"체육관", "운동장", "강당", "음악실", "미술실", "과학실", "컴퓨터실", "영어실", "도서실", "기타"}
        Using conn = GetConnection()
            Using tx = conn.BeginTransaction()
                For i = 0 To defaults.Length - 1
                    ' INSERT OR IGNORE skips a row that conflicts with an existing key instead of
                    ' failing, so the single commit still succeeds when some defaults are already
                    ' present.
                    Using cmd As New SQLiteCommand("INSERT OR IGNORE INTO 학교특별실 (순번, 이름) VALUES (@순번, @이름)", conn, tx)
                        cmd.Parameters.AddWithValue("@순번", i + 1)
                        cmd.Parameters.AddWithValue("@이름", defaults(i))
                        cmd.ExecuteNonQuery()
                    End Using
                Next
                tx.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>학교특별실 상세 조회 (순번, 이름, 동시사용, 비고)</summary>
    Public Shared Function Get학교특별실상세() As DataTable
        Dim dt As New DataTable()
        Using conn = GetConnection()
            ' Full rows for editing: 순번, 이름, 동시사용 and 비고, in the same 순번 order as Get학교특별실.
            Using da As New SQLiteDataAdapter("SELECT 순번, 이름, 동시사용, 비고 FROM 학교특별실 ORDER BY 순번", conn)
                da.Fill(dt)
            End Using
        End Using
        ' 빈 테이블이면 기본 특별실 자동 시드 후 재조회
        If dt.Rows.Count = 0 Then
            ' Seeds, then re-reads on a new connection; dt.Clear removes rows but keeps the
            ' columns from the first Fill, so the second Fill loads into the same schema.
            Seed학교특별실Default()
            Using conn = GetConnection()
                Using da As New SQLiteDataAdapter("SELECT 순번, 이름, 동시사용, 비고 FROM 학교특별실 ORDER BY 순번", conn)
                    dt.Clear()
                    da.Fill(dt)
                End Using
            End Using
        End If
        Return dt
    End Function

    ''' <summary>학교특별실 상세 저장 (전체 교체, Tuple: Name, MaxConcurrent, Note)</summary>
    Public Shared Sub Save학교특별실상세(rooms As IEnumerable(Of Tuple(Of String, Integer, String)))
        ' Replaces the whole room list in one transaction: if any insert throws, the transaction
        ' is disposed without Commit and the earlier DELETE is rolled back, leaving the previous
        ' list.
        Using conn = GetConnection()
            Using tx = conn.BeginTransaction()
                Using delCmd As New SQLiteCommand("DELETE FROM 학교특별실", conn, tx)
                    delCmd.ExecuteNonQuery()
                End Using
                ' 순번 counts only inserted rooms, so blanks leave no gaps: (" 강당 ",0,Nothing),
                ' ("",2,"x"), ("과학실",3,"n") store 1/강당/1/"" and 2/과학실/3/n.
                Dim order As Integer = 1
                For Each r In rooms
                    If String.IsNullOrWhiteSpace(r.Item1) Then Continue For
                    Using cmd As New SQLiteCommand("INSERT INTO 학교특별실 (순번, 이름, 동시사용, 비고) VALUES (@순번, @이름, @동시사용, @비고)", conn, tx)
                        cmd.Parameters.AddWithValue("@순번", order)
                        cmd.Parameters.AddWithValue("@이름", r.Item1.Trim())
                        ' A 동시사용 of zero or less is stored as 1, so every room saved here allows
                        ' at least one simultaneous use.
                        cmd.Parameters.AddWithValue("@동시사용", If(r.Item2 <= 0, 1, r.Item2))
                        cmd.Parameters.AddWithValue("@비고", If(r.Item3, ""))
                        cmd.ExecuteNonQuery()
                    End Using
                    order += 1
                Next
                tx.Commit()
            End Using
        End Using
    End Sub

    ' ============================================================
    '  주간부록 (Weekly Appendix) — master.db
    ' ============================================================

    Public Shared Function Get주간부록(카테고리 As String, 타입 As String) As DataTable
        ' Returns the entries of one category and type in 순서 order, read through
        ' GetMasterConnection.
        Using conn = GetMasterConnection()
            Dim sql As String = "SELECT * FROM 주간부록 WHERE 카테고리=@카테고리 AND 타입=@타입 ORDER BY 순서"
            Using cmd As New SQLiteCommand(sql, conn)
                cmd.Parameters.AddWithValue("@카테고리", 카테고리)
                cmd.Parameters.AddWithValue("@타입", 타입)
                Dim dt As New DataTable()
                Using da As New SQLiteDataAdapter(cmd) : da.Fill(dt) : End Using
                Return dt
            End Using
        End Using
    End Function

    Public Shared Function Get주간부록랜덤(카테고리 As String) As DataRow
        Using conn = GetMasterConnection()
            ' Picks one row of the category at random, regardless of 타입, and returns Nothing when
            ' the category has no entries.
            Dim sql As String = "SELECT * FROM 주간부록 WHERE 카테고리=@카테고리 ORDER BY RANDOM() LIMIT 1"
            Using cmd As New SQLiteCommand(sql, conn)
                cmd.Parameters.AddWithValue("@카테고리", 카테고리)
                Dim dt As New DataTable()
                Using da As New SQLiteDataAdapter(cmd) : da.Fill(dt) : End Using
                If dt.Rows.Count > 0 Then Return dt.Rows(0)
                Return Nothing
            End Using
        End Using
    End Function

    ''' <summary>주간부록 저장 — 카테고리의 기존 항목을 모두 지우고 목록대로 A 타입으로 재저장</summary>
    Public Shared Sub Replace주간부록(카테고리 As String, 내용s As List(Of String), 출처s As List(Of String))
        ' Deletes the category's rows of every 타입, then reinserts the list as type 'A' in one
        ' transaction, so a failure restores the previous entries.
        Using conn = GetMasterConnection()
            Using tx = conn.BeginTransaction()
                Using delCmd As New SQLiteCommand("DELETE FROM 주간부록 WHERE 카테고리=@c", conn, tx)
                    delCmd.Parameters.AddWithValue("@c", 카테고리)
                    delCmd.ExecuteNonQuery()
                End Using
                ' 수정일 is not set here, unlike in Save주간부록.
                Dim sql As String = "INSERT INTO 주간부록 (카테고리, 타입, 순서, 내용, 출처) VALUES (@카테고리, 'A', @순서, @내용, @출처)"
                Dim saved As Integer = 0
                For i = 0 To 내용s.Count - 1
                    Dim txt As String = If(내용s(i), "").Trim()
                    If txt = "" Then Continue For
                    ' 순서 counts only saved lines, while 출처s is indexed by original position: 내용s
                    ' {"a"," ","b"} with 출처s {"x"} stores a/1/x and b/2/"" because index 2 is past
                    ' the end of 출처s.
                    saved += 1
                    Dim src As String = ""
                    If 출처s IsNot Nothing AndAlso i < 출처s.Count Then src = If(출처s(i), "")
                    Using cmd As New SQLiteCommand(sql, conn, tx)
                        cmd.Parameters.AddWithValue("@카테고리", 카테고리)
                        cmd.Parameters.AddWithValue("@순서", saved)
                        cmd.Parameters.AddWithValue("@내용", txt)
                        cmd.Parameters.AddWithValue("@출처", src)
                        cmd.ExecuteNonQuery()
                    End Using
                Next
                tx.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>주간부록 묶음(다중 카테고리)에서 주차별 순환 선택</summary>
    Public Shared Function Get주간부록순환묶음(카테고리들 As String(), 주차 As Integer) As DataRow
        ' No categories yields Nothing; a single category goes to the per-category rotation, which
        ' orders rows the same way and so picks the same row.
        If 카테고리들 Is Nothing OrElse 카테고리들.Length = 0 Then Return Nothing
        If 카테고리들.Length = 1 Then Return Get주간부록순환(카테고리들(0), 주차)
        Using conn = GetMasterConnection()
            Dim params As New List(Of String)
            Dim dt As New DataTable()
            Using cmd As New SQLiteCommand(conn)
                ' One parameter per category (@c0, @c1, ...) keeps values out of the SQL text; the
                ' same names are reused in the IN list and the CASE.
                For i = 0 To 카테고리들.Length - 1
                    Dim p = "@c" & i
                    params.Add(p)
                    cmd.Parameters.AddWithValue(p, 카테고리들(i))
                Next
                ' The CASE maps each category to its array position, so rows are grouped in caller
                ' order, then by 순서 and id; a repeated category matches only its first WHEN, and
                ' ELSE 99 is not reached because IN admits only listed categories.
                Dim caseExpr As New System.Text.StringBuilder("CASE 카테고리")
                For i = 0 To 카테고리들.Length - 1 : caseExpr.Append(" WHEN ").Append(params(i)).Append(" THEN ").Append(i) : Next
                caseExpr.Append(" ELSE 99 END")
                cmd.CommandText = "SELECT * FROM 주간부록 WHERE 카테고리 IN (" & String.Join(",", params) & ") ORDER BY " & caseExpr.ToString() & ", 순서, id"
                Using da As New SQLiteDataAdapter(cmd) : da.Fill(dt) : End Using
            End Using
            If dt.Rows.Count = 0 Then Return Nothing
            Dim total = dt.Rows.Count
            ' Same rotation as Get주간부록순환 but over the combined list, so successive weeks walk
            ' through one category's entries and then continue into the next.
            Dim idx = ((주차 - 1) Mod total + total) Mod total
            Return dt.Rows(idx)
        End Using
    End Function

    ''' <summary>주간부록 순환 선택 (주차 번호 기반)</summary>
    Public Shared Function Get주간부록순환(카테고리 As String, 주차 As Integer) As DataRow
        Using conn = GetMasterConnection()
            ' Ties on 순서 break by id, so the rotation order stays the same between calls.
            Dim sql As String = "SELECT * FROM 주간부록 WHERE 카테고리=@카테고리 ORDER BY 순서, id"
            Using cmd As New SQLiteCommand(sql, conn)
                cmd.Parameters.AddWithValue("@카테고리", 카테고리)
                Dim dt As New DataTable()
                Using da As New SQLiteDataAdapter(cmd) : da.Fill(dt) : End Using
                If dt.Rows.Count = 0 Then Return Nothing
                Dim total As Integer = dt.Rows.Count
                ' Week 1 maps to the first row and the index wraps: with 5 rows, 주차 7 gives (6 Mod
                ' 5 + 5) Mod 5 = 1, the second row; VB's Mod keeps the dividend's sign, so the
                ' added total makes 주차 0 give (-1 + 5) Mod 5 = 4, the last row.
                Dim idx As Integer = ((주차 - 1) Mod total + total) Mod total
                Return dt.Rows(idx)
            End Using
        End Using
    End Function

    Public Shared Sub Save주간부록(카테고리 As String, 타입 As String, 순서 As Integer, 내용 As String, 출처 As String)
        Using conn = GetMasterConnection()
            ' Appends one entry without deleting anything and stamps 수정일 with SQLite's local
            ' current time; a null 출처 is stored as an empty string.
            Dim sql As String = "INSERT INTO 주간부록 (카테고리, 타입, 순서, 내용, 출처, 수정일) " &
                "VALUES (@카테고리, @타입, @순서, @내용, @출처, datetime('now','localtime'))"
            Using cmd As New SQLiteCommand(sql, conn)
                cmd.Parameters.AddWithValue("@카테고리", 카테고리)
                cmd.Parameters.AddWithValue("@타입", 타입)
                cmd.Parameters.AddWithValue("@순서", 순서)
                cmd.Parameters.AddWithValue("@내용", 내용)
                cmd.Parameters.AddWithValue("@출처", If(출처, ""))
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Fills 주간부록 with default entries on the caller's connection in one transaction; each
    ''' category's rows get type 'A' and 순서 numbered from 1.
    ''' </summary>
    Private Shared Sub Seed주간부록Default(conn As SQLiteConnection)
        Dim sql As String = "INSERT INTO 주간부록 (카테고리, 타입, 순서, 내용, 출처) VALUES (@카테고리, @타입, @순서, @내용, @출처)"

        Using tx = conn.BeginTransaction()
            ' 속담 Type A
            Dim 속담() As String = {
                "낮말은 새가 듣고 밤말은 쥐가 듣는다",
                "가는 말이 고와야 오는 말이 곱다",
                "세 살 버릇 여든까지 간다",
                "백지장도 맞들면 낫다",
                "소 잃고 외양간 고친다",
                "아는 것이 힘이다",
                "콩 심은 데 콩 나고 팥 심은 데 팥 난다",
                "티끌 모아 태산",
                "하늘은 스스로 돕는 자를 돕는다",
                "천리 길도 한 걸음부터"
            }
            ' These entries have no second column, so 출처 is always an empty string.
            For i = 0 To 속담.Length - 1
                Using cmd As New SQLiteCommand(sql, conn, tx)
                    cmd.Parameters.AddWithValue("@카테고리", "속담")
                    cmd.Parameters.AddWithValue("@타입", "A")
                    cmd.Parameters.AddWithValue("@순서", i + 1)
                    cmd.Parameters.AddWithValue("@내용", 속담(i))
                    cmd.Parameters.AddWithValue("@출처", "")
                    cmd.ExecuteNonQuery()
                End Using
            Next

            ' 수수께끼 Type A (내용|출처)
            Dim 수수께끼(,) As String = {
                {"다리가 네 개인데 걸을 수 없는 것은?", "정답: 책상"},
                {"입은 있는데 말을 못하는 것은?", "정답: 병"},
                {"머리는 있는데 뇌가 없는 것은?", "정답: 못"},
                {"목은 있는데 머리가 없는 것은?", "정답: 셔츠"},
                {"눈은 있는데 볼 수 없는 것은?", "정답: 태풍의 눈"}
            }
            ' Column 0 of each pair goes to 내용 and column 1 to 출처; the bound 4 is fixed, so it
            ' covers exactly the five pairs listed and must be changed if pairs are added.
            For i = 0 To 4
                Using cmd As New SQLiteCommand(sql, conn, tx)
                    cmd.Parameters.AddWithValue("@카테고리", "수수께끼")
                    cmd.Parameters.AddWithValue("@타입", "A")
                    cmd.Parameters.AddWithValue("@순서", i + 1)
                    cmd.Parameters.AddWithValue("@내용", 수수께끼(i, 0))
                    cmd.Parameters.AddWithValue("@출처", 수수께끼(i, 1))
                    cmd.ExecuteNonQuery()
                End Using
            Next

            ' 한자 Type A (한자|뜻)
            Dim 한자(,) As String = {
                {"學 (배울 학)", "배움을 뜻하는 글자"},
                {"習 (익힐 습)", "익히다, 연습하다"},
                {"友 (벗 우)", "친구를 뜻하는 글자"},
                {"情 (뜻 정)", "마음, 정을 뜻함"},
                {"愛 (사랑 애)", "사랑을 뜻하는 글자"}
            }
            ' Same layout as above: first column to 내용, second to 출처, five pairs set by the fixed
            ' bound.
            For i = 0 To 4
                Using cmd As New SQLiteCommand(sql, conn, tx)
                    cmd.Parameters.AddWithValue("@카테고리", "한자")
                    cmd.Parameters.AddWithValue("@타입", "A")
                    cmd.Parameters.AddWithValue("@순서", i + 1)
                    cmd.Parameters.AddWithValue("@내용", 한자(i, 0))
                    cmd.Parameters.AddWithValue("@출처", 한자(i, 1))
                    cmd.ExecuteNonQuery()
                End Using
            Next

            ' 명언 Type A (명언|출처)
            Dim 명언(,) As String = {
                {"작은 일에도 최선을 다하는 사람이 큰 일도 해낼 수 있다", ""},
                {"실패는 성공의 어머니다", "에디슨"},
                {"오늘 할 수 있는 일을 내일로 미루지 말라", "벤저민 프랭클린"},
                {"꿈을 크게 가져라, 그러면 작게 이루더라도 큰 것이다", ""},
                {"노력 없이 얻어지는 것은 아무것도 없다", ""}
            }
            ' Pairs with an empty second column store an empty 출처.
            For i = 0 To 4
                Using cmd As New SQLiteCommand(sql, conn, tx)
                    cmd.Parameters.AddWithValue("@카테고리", "명언")
                    cmd.Parameters.AddWithValue("@타입", "A")
                    cmd.Parameters.AddWithValue("@순서", i + 1)
                    cmd.Parameters.AddWithValue("@내용", 명언(i, 0))
                    cmd.Parameters.AddWithValue("@출처", 명언(i, 1))
                    cmd.ExecuteNonQuery()
                End Using
            Next

            ' Nothing is kept until this Commit; an exception before it rolls back all four
            ' categories together.
            tx.Commit()
        End Using
    End Sub

    ' ============================================================
    '  가정통신 공유 (Family Letter Sharing)
    ' ============================================================

    ''' <summary>해당 학년/학기/연도/주차의 모든 반 가정통신 공유 정보 조회</summary>
    Public Shared Function Get가정통신공유(학년 As Integer, 학기 As String, 연도 As String, 주차 As Integer) As DataTable
        ' Reads 주간정보 on the main connection for every 반 of a grade in one week, with no filter by
        ' teacher.
        Using conn = GetConnection()
            ' The condition 가정통신 != '' also drops rows where 가정통신 is NULL, since a comparison with
            ' NULL is never true in SQL.
            Using cmd As New SQLiteCommand(
                "SELECT 반, 가정통신 FROM 주간정보 " &
                "WHERE 학년=@학년 AND 학기=@학기 AND 연도=@연도 AND 주차=@주차 AND 가정통신 != '' " &
                "ORDER BY 반", conn)
                cmd.Parameters.AddWithValue("@학년", 학년)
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

End Class
End Namespace
