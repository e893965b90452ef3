' Shared routines on the partial EasyEduDb class read and write the SQLite tables that hold
' specialist timetables: a per-class cell grid, each teacher's base timetable, a per-class annual
' timetable, a register of transferred teachers, a per-teacher JSON blob, and weekly progress
' slots. The bulk savers all follow one pattern. Inside a single transaction they first delete
' every row matching the key parameters, then insert one row per DataTable row whose subject is
' not blank. Several methods first call an Ensure helper that creates a table or adds a column and
' swallows its own errors. Most readers return an empty table, list or string when nothing
' matches, and many also return that on exceptions.
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports System.Data
Imports System.Data.SQLite
Imports System.IO

Namespace Data
    Partial Public Class EasyEduDb

        ' ── 전담시간표 — 스프레드 전체 저장 (교실업무 설정탭) ──────────────
        Public Shared Sub Save전담시간표All(학기 As String, 연도 As String, dt As DataTable)
            ' The delete and every insert share tx. If any insert throws, for example
            ' Convert.ToInt32 on a non-numeric 학년, the transaction is disposed without Commit and
            ' rolled back, so the earlier timetable for this 학기/연도 survives intact.
            Using conn = GetConnection()
                Using tx = conn.BeginTransaction()
                    ' The delete covers every grade and class for the semester and year, so dt
                    ' must carry the whole spread. Any class absent from dt is left with no rows
                    ' afterwards.
                    Using cmd = New SQLiteCommand("DELETE FROM 전담시간표 WHERE 학기=@학기 AND 연도=@연도", conn, tx)
                        cmd.Parameters.AddWithValue("@학기", 학기)
                        cmd.Parameters.AddWithValue("@연도", 연도)
                        cmd.ExecuteNonQuery()
                    End Using
                    ' The columns 학년, 반, 요일, 교시 and 전담과목 must exist in dt. If one is missing,
                    ' row(...) throws and the whole save is rolled back.
                    For Each row As DataRow In dt.Rows
                        Dim mars As String = row("전담과목").ToString()

                        ' Blank or whitespace-only subject cells produce no row, so clearing a
                        ' cell in the spread removes that slot rather than storing an empty entry.
                        If String.IsNullOrWhiteSpace(mars) Then Continue For

                        Using cmd2 = New SQLiteCommand(
                            "INSERT INTO 전담시간표 (학년,반,학기,요일,교시,전담과목,전담교사,특별실,연도) " &
                            "VALUES (@학년,@반,@학기,@요일,@교시,@과목,@교사,@특별실,@연도)", conn, tx)
                            ' Convert.ToInt32 throws on DBNull or non-numeric text. A row that has
                            ' a subject but an empty 학년, 반 or 교시 therefore aborts the save.
                            cmd2.Parameters.AddWithValue("@학년",   Convert.ToInt32(row("학년")))
                            cmd2.Parameters.AddWithValue("@반",     Convert.ToInt32(row("반")))
                            cmd2.Parameters.AddWithValue("@학기",   학기)
                            cmd2.Parameters.AddWithValue("@요일",   row("요일").ToString())
                            cmd2.Parameters.AddWithValue("@교시",   Convert.ToInt32(row("교시")))
                            cmd2.Parameters.AddWithValue("@과목",   mars)
                            ' Optional columns: if dt lacks 전담교사 or 특별실, an empty string is
                            ' stored. If the column exists but holds DBNull, ToString also yields
                            ' "".
                            cmd2.Parameters.AddWithValue("@교사",   If(dt.Columns.Contains("전담교사"), row("전담교사").ToString(), ""))
                            cmd2.Parameters.AddWithValue("@특별실", If(dt.Columns.Contains("특별실"), row("특별실").ToString(), ""))
                            cmd2.Parameters.AddWithValue("@연도",   연도)
                            cmd2.ExecuteNonQuery()
                        End Using
                    Next
                    ' Commit runs only after every row is inserted, so readers never see a
                    ' half-written timetable.
                    tx.Commit()
                End Using
            End Using
        End Sub

        ' ── 특정 셀 조회: 학년+반+요일+교시 → 전담과목 (연도로 필터) ───
        Public Shared Function Get전담Cell(학년 As Integer, 반 As Integer,
                                            학기 As String, 요일 As String,
                                            교시 As Integer, 연도 As String) As String
            ' LIMIT 1 returns a single value even if duplicate rows exist; with no ORDER BY, which
            ' duplicate wins is unspecified. A missing row and a NULL subject both come back as
            ' "", so callers cannot tell them apart.
            Using conn = GetConnection()
                Dim sql = "SELECT 전담과목 FROM 전담시간표 " &
                          "WHERE 학년=@학년 AND 반=@반 AND 학기=@학기 AND 요일=@요일 AND 교시=@교시 AND 연도=@연도 LIMIT 1"
                Using cmd = New SQLiteCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@반", 반)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@요일", 요일)
                    cmd.Parameters.AddWithValue("@교시", 교시)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Dim r = cmd.ExecuteScalar()
                    Return If(r Is Nothing OrElse r Is DBNull.Value, "", r.ToString())
                End Using
            End Using
        End Function

        ' ── 전담교사 기본시간표 조회 (교사명 + 학기 + 연도로 필터) ──────────────────
        Public Shared Function Get전담교사기본시간표(교사명 As String, 학기 As String, 연도 As String) As DataTable
            Using conn = GetConnection()
                ' The Ensure call runs first so SELECT * includes the 특별실 column even on databases
                ' created before that column was added.
                Ensure전담교사기본시간표(conn)
                Dim sql = "SELECT * FROM 전담교사기본시간표 WHERE 교사명=@교사 AND 학기=@학기 AND 연도=@연도 ORDER BY 요일, 교시"
                Using cmd = New SQLiteCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@교사", 교사명)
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

        ' ── 전담교사 기본시간표 테이블 보장 (특별실 컬럼 추가) ──────────────
        Private Shared Sub Ensure전담교사기본시간표(conn As SQLiteConnection)
            ' ALTER TABLE runs on every call. Once the column exists, SQLite raises a
            ' duplicate-column error, which the empty Catch swallows, so repeated calls are
            ' harmless. Any other failure on this statement is ignored too.
            Try
                Using c = New SQLiteCommand(
                    "ALTER TABLE 전담교사기본시간표 ADD COLUMN 특별실 TEXT DEFAULT ''", conn)
                    c.ExecuteNonQuery()
                End Using
            Catch : End Try
        End Sub

        ' ── 전담교사 기본시간표 전체 저장 (스프레드 → DB) ──────────────────────
        Public Shared Sub Save전담교사기본시간표(교사명 As String, 학기 As String, 연도 As String, dt As DataTable)
            Using conn = GetConnection()
                ' The Ensure call runs outside and before the transaction, so the 특별실 column
                ' exists by the time the INSERT names it.
                Ensure전담교사기본시간표(conn)
                Using tx = conn.BeginTransaction()
                    ' The delete is scoped to one teacher, semester and year; other teachers' base
                    ' timetables are untouched.
                    Using cmd = New SQLiteCommand(
                        "DELETE FROM 전담교사기본시간표 WHERE 교사명=@교사 AND 학기=@학기 AND 연도=@연도", conn, tx)
                        cmd.Parameters.AddWithValue("@교사", 교사명)
                        cmd.Parameters.AddWithValue("@학기", 학기)
                        cmd.Parameters.AddWithValue("@연도", 연도)
                        cmd.ExecuteNonQuery()
                    End Using
                    For Each row As DataRow In dt.Rows
                        Dim mars  As String = row("과목").ToString()
                        ' Rows with a blank 과목 are skipped, which is how emptied cells are
                        ' removed.
                        If String.IsNullOrWhiteSpace(mars) Then Continue For
                        Using cmd2 = New SQLiteCommand(
                            "INSERT INTO 전담교사기본시간표 (교사명,학기,연도,요일,교시,과목,대상학년,대상반,특별실) " &
                            "VALUES (@교사,@학기,@연도,@요일,@교시,@과목,@대학년,@대반,@특별실)", conn, tx)
                            cmd2.Parameters.AddWithValue("@교사",    교사명)
                            cmd2.Parameters.AddWithValue("@학기",    학기)
                            cmd2.Parameters.AddWithValue("@연도",    연도)
                            cmd2.Parameters.AddWithValue("@요일",    row("요일").ToString())
                            cmd2.Parameters.AddWithValue("@교시",    Convert.ToInt32(row("교시")))
                            cmd2.Parameters.AddWithValue("@과목",    mars)
                            ' When dt has no 대상학년 or 대상반 column, 0 is stored. Get전담교사학반목록 filters
                            ' on > 0, so such rows never show up in the class list. If the column
                            ' exists but a cell is DBNull, Convert.ToInt32 throws and the save
                            ' rolls back.
                            cmd2.Parameters.AddWithValue("@대학년",  If(dt.Columns.Contains("대상학년"), Convert.ToInt32(row("대상학년")), 0))
                            cmd2.Parameters.AddWithValue("@대반",    If(dt.Columns.Contains("대상반"), Convert.ToInt32(row("대상반")), 0))
                            ' A DBNull cell is not Nothing, so the inner If passes it through
                            ' unchanged. DBNull.ToString then gives "", which means both a missing
                            ' column and a null cell store an empty string.
                            cmd2.Parameters.AddWithValue("@특별실",  If(dt.Columns.Contains("특별실"), If(row("특별실"), "").ToString(), ""))
                            cmd2.ExecuteNonQuery()
                        End Using
                    Next
                    tx.Commit()
                End Using
            End Using
        End Sub

        '──────────────────────────────────────────────────────────────
        ' 전담연간시간표 CRUD
        '──────────────────────────────────────────────────────────────
        Public Shared Function Get전담연간시간표(교사명 As String, 학년 As Integer, 반 As Integer,
                                                학기 As String, 연도 As String) As DataTable
            Using conn = GetConnection()
                ' Rows come back ordered by week, then day, then period, so a caller can walk them
                ' as a timeline.
                Dim sql = "SELECT * FROM 전담연간시간표 WHERE 교사명=@교사 AND 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도 ORDER BY 주차, 요일, 교시"
                Using cmd = New SQLiteCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@교사", 교사명)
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

        Public Shared Sub Save전담연간시간표(교사명 As String, 학년 As Integer, 반 As Integer,
                                            학기 As String, 연도 As String, dt As DataTable)
            Using conn = GetConnection()
                Using tx = conn.BeginTransaction()
                    ' The delete is keyed on teacher, grade, class, semester and year. Saving one
                    ' class's annual grid leaves the same teacher's other classes intact.
                    Using cmd = New SQLiteCommand(
                        "DELETE FROM 전담연간시간표 WHERE 교사명=@교사 AND 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도",
                        conn, tx)
                        cmd.Parameters.AddWithValue("@교사", 교사명)
                        cmd.Parameters.AddWithValue("@학년", 학년)
                        cmd.Parameters.AddWithValue("@반", 반)
                        cmd.Parameters.AddWithValue("@학기", 학기)
                        cmd.Parameters.AddWithValue("@연도", 연도)
                        cmd.ExecuteNonQuery()
                    End Using
                    For Each row As DataRow In dt.Rows
                        Dim mars As String = row("과목").ToString()
                        If String.IsNullOrWhiteSpace(mars) Then Continue For
                        Using cmd2 = New SQLiteCommand(
                            "INSERT INTO 전담연간시간표 (교사명,학년,반,학기,연도,주차,요일,교시,과목,구분,행사명,날짜) " &
                            "VALUES (@교사,@학년,@반,@학기,@연도,@주차,@요일,@교시,@과목,@구분,@행사,@날짜)", conn, tx)
                            cmd2.Parameters.AddWithValue("@교사", 교사명)
                            cmd2.Parameters.AddWithValue("@학년", 학년)
                            cmd2.Parameters.AddWithValue("@반", 반)
                            cmd2.Parameters.AddWithValue("@학기", 학기)
                            cmd2.Parameters.AddWithValue("@연도", 연도)
                            ' 주차 and 교시 are required and must convert to integers; otherwise the
                            ' insert throws and everything rolls back.
                            cmd2.Parameters.AddWithValue("@주차", Convert.ToInt32(row("주차")))
                            cmd2.Parameters.AddWithValue("@요일", row("요일").ToString())
                            cmd2.Parameters.AddWithValue("@교시", Convert.ToInt32(row("교시")))
                            cmd2.Parameters.AddWithValue("@과목", mars)
                            ' 구분 falls back to "기" only when the column is absent. If the column
                            ' exists but the cell is DBNull, "" is stored instead of "기". 행사명 and
                            ' 날짜 default to "".
                            cmd2.Parameters.AddWithValue("@구분", If(dt.Columns.Contains("구분"), row("구분").ToString(), "기"))
                            cmd2.Parameters.AddWithValue("@행사", If(dt.Columns.Contains("행사명"), row("행사명").ToString(), ""))
                            cmd2.Parameters.AddWithValue("@날짜", If(dt.Columns.Contains("날짜"), row("날짜").ToString(), ""))
                            cmd2.ExecuteNonQuery()
                        End Using
                    Next
                    tx.Commit()
                End Using
            End Using
        End Sub

        ' ── 전담교사기본시간표에서 학년/반 목록 추출 ──────────────────────────
        Public Shared Function Get전담교사학반목록(교사명 As String, 학기 As String, 연도 As String) As DataTable
            Using conn = GetConnection()
                ' DISTINCT yields each grade/class pair once. For example, stored pairs (3,2),
                ' (3,2), (4,1) and (0,0) return (3,2) and (4,1); the 0 defaults written by the
                ' base-timetable save are excluded.
                Dim sql = "SELECT DISTINCT 대상학년, 대상반 FROM 전담교사기본시간표 " &
                          "WHERE 교사명=@교사 AND 학기=@학기 AND 연도=@연도 AND 대상학년 > 0 AND 대상반 > 0 " &
                          "ORDER BY 대상학년, 대상반"
                Using cmd = New SQLiteCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@교사", 교사명)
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

        ' ── 전담교사목록 (중복 없는 교사명) ────────────────────────────────────
        Public Shared Function Get전담교사목록(연도 As String) As List(Of String)
            ' Empty names are dropped. Any exception, including a missing table, ends the read
            ' quietly and returns whatever names were collected so far, possibly none.
            Dim result As New List(Of String)
            Try
                Using conn = GetConnection()
                    Using cmd = New SQLiteCommand(
                        "SELECT DISTINCT 교사명 FROM 전담교사기본시간표 WHERE 연도=@연도 ORDER BY 교사명", conn)
                        cmd.Parameters.AddWithValue("@연도", 연도)
                        Using r = cmd.ExecuteReader()
                            While r.Read()
                                Dim nm = r.GetString(0)
                                If Not String.IsNullOrEmpty(nm) Then result.Add(nm)
                            End While
                        End Using
                    End Using
                End Using
            Catch : End Try
            Return result
        End Function

#Region "이관전담교사"
        Private Shared Sub EnsureTable이관전담교사(conn As SQLiteConnection)
            Try
                Using c = New SQLiteCommand(
                    "CREATE TABLE IF NOT EXISTS 이관전담교사 (교사명 TEXT NOT NULL, 연도 TEXT NOT NULL, 등록일 TEXT, PRIMARY KEY(교사명,연도))", conn)
                    c.ExecuteNonQuery()
                End Using
            Catch : End Try
        End Sub

        Public Shared Sub Save이관전담교사(교사명 As String, 연도 As String)
            ' Blank names are ignored. The name is trimmed before storing, and Is이관전담교사 trims too,
            ' so padded and unpadded spellings of a name match.
            If String.IsNullOrWhiteSpace(교사명) Then Return
            Using conn = GetConnection()
                EnsureTable이관전담교사(conn)
                Using cmd = New SQLiteCommand(
                    "INSERT OR IGNORE INTO 이관전담교사 (교사명,연도,등록일) VALUES (@교사,@연도,@등록일)", conn)
                    cmd.Parameters.AddWithValue("@교사", 교사명.Trim())
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    cmd.Parameters.AddWithValue("@등록일", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Names are returned as stored (already trimmed) in sorted order; errors yield a partial
        ''' or empty list instead of an exception.
        ''' </summary>
        Public Shared Function Get이관전담교사목록(연도 As String) As List(Of String)
            Dim list As New List(Of String)
            Try
                Using conn = GetConnection()
                    EnsureTable이관전담교사(conn)
                    Using cmd = New SQLiteCommand(
                        "SELECT 교사명 FROM 이관전담교사 WHERE 연도=@연도 ORDER BY 교사명", conn)
                        cmd.Parameters.AddWithValue("@연도", 연도)
                        Using rd = cmd.ExecuteReader()
                            While rd.Read()
                                Dim 이름 = rd.GetString(0)
                                If 이름 <> "" Then list.Add(이름)
                            End While
                        End Using
                    End Using
                End Using
            Catch : End Try
            Return list
        End Function

        '이관전담교사 여부 확인 — 주간진도 파싱/카운트에서 제외 대상 판단용
        Public Shared Function Is이관전담교사(교사명 As String, 연도 As String) As Boolean
            ' A blank name and any database failure both return False, so on error a teacher is
            ' treated as not registered.
            If String.IsNullOrWhiteSpace(교사명) Then Return False
            Try
                Using conn = GetConnection()
                    EnsureTable이관전담교사(conn)
                    Using cmd = New SQLiteCommand(
                        "SELECT COUNT(*) FROM 이관전담교사 WHERE 교사명=@교사 AND 연도=@연도", conn)
                        cmd.Parameters.AddWithValue("@교사", 교사명.Trim())
                        cmd.Parameters.AddWithValue("@연도", 연도)
                        ' Thanks to the primary key, COUNT is 0 or 1 here; > 0 turns it into the
                        ' Boolean answer.
                        Return Convert.ToInt32(cmd.ExecuteScalar()) > 0
                    End Using
                End Using
            Catch
                Return False
            End Try
        End Function

#End Region

#Region "전담교사연간"

        Private Shared Sub EnsureTable전담교사연간(conn As SQLiteConnection)
            Try
                Using c = New SQLiteCommand(
                    "CREATE TABLE IF NOT EXISTS 전담교사연간 (교사명 TEXT NOT NULL, 학기 TEXT NOT NULL, 연도 TEXT NOT NULL, 데이터 TEXT, 수정일 TEXT, PRIMARY KEY(교사명,학기,연도))", conn)
                    c.ExecuteNonQuery()
                End Using
            Catch : End Try
        End Sub

        ''' <summary>
        ''' This is an upsert: it inserts a new key or replaces 데이터 and 수정일 on an existing one.
        ''' Nothing for the name or data is stored as "". This method has no Try, so write failures
        ''' reach the caller.
        ''' </summary>
        Public Shared Sub SaveJeondamTeacher(교사명 As String, 학기 As String, 연도 As String, jsonData As String)
            Using conn = GetConnection()
                EnsureTable전담교사연간(conn)
                Using cmd = New SQLiteCommand(
                    "INSERT INTO 전담교사연간 (교사명,학기,연도,데이터,수정일) " &
                    "VALUES (@교사,@학기,@연도,@데이터,datetime('now','localtime')) " &
                    "ON CONFLICT(교사명,학기,연도) DO UPDATE SET 데이터=@데이터, 수정일=datetime('now','localtime')",
                    conn)
                    cmd.Parameters.AddWithValue("@교사", If(교사명, ""))
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    cmd.Parameters.AddWithValue("@데이터", If(jsonData, ""))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        Public Shared Function GetJeondamTeacher(교사명 As String, 학기 As String, 연도 As String) As String
            Try
                Using conn = GetConnection()
                    EnsureTable전담교사연간(conn)
                    Dim result = ReadJeondamTeacherRow(conn, 교사명, 학기, 연도)
                    ' Fallback: when the requested semester has no data, the "연간" row is read
                    ' instead. For example, asking for 학기 "1" with only an "연간" row stored returns
                    ' the 연간 JSON. When 학기 is already "연간", no second read happens.
                    If String.IsNullOrEmpty(result) AndAlso 학기 <> "연간" Then result = ReadJeondamTeacherRow(conn, 교사명, "연간", 연도)
                    Return If(result, "")
                End Using
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' No fallback here. Callers use it to learn whether a semester-specific row itself exists;
        ''' "" means none, or an error.
        ''' </summary>
        Public Shared Function GetJeondamTeacherExact(교사명 As String, 학기 As String, 연도 As String) As String
            Try
                Using conn = GetConnection()
                    EnsureTable전담교사연간(conn)
                    Return ReadJeondamTeacherRow(conn, 교사명, 학기, 연도)
                End Using
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' This reads on a connection the caller owns, after the caller has run the Ensure helper.
        ''' A missing row and a NULL 데이터 both map to "".
        ''' </summary>
        Private Shared Function ReadJeondamTeacherRow(conn As SQLiteConnection, 교사명 As String, 학기 As String, 연도 As String) As String
            Using cmd = New SQLiteCommand(
                "SELECT 데이터 FROM 전담교사연간 WHERE 교사명=@교사 AND 학기=@학기 AND 연도=@연도", conn)
                cmd.Parameters.AddWithValue("@교사", If(교사명, ""))
                cmd.Parameters.AddWithValue("@학기", 학기)
                cmd.Parameters.AddWithValue("@연도", 연도)
                Dim result = cmd.ExecuteScalar()
                Return If(result Is Nothing OrElse result Is DBNull.Value, "", result.ToString())
            End Using
        End Function

        '전담교사 전체 읽기 — 모든 교사의 전담데이터 순차 읽기
        ' 반환: List of (교사명, jsonData)
        Public Shared Function GetAllJeondamTeachers(학기 As String, 연도 As String) As List(Of System.Tuple(Of String, String))
            Dim results As New List(Of System.Tuple(Of String, String))
            Try
                Using conn = GetConnection()
                    EnsureTable전담교사연간(conn)
                    Using cmd = New SQLiteCommand(
                        "SELECT 교사명, 데이터 FROM 전담교사연간 WHERE 학기=@학기 AND 연도=@연도 ORDER BY 수정일", conn)
                        cmd.Parameters.AddWithValue("@학기", 학기)
                        cmd.Parameters.AddWithValue("@연도", 연도)
                        Using reader = cmd.ExecuteReader()
                            While reader.Read()
                                Dim 교사명 = If(reader.IsDBNull(0), "", reader.GetString(0))
                                Dim 데이터 = If(reader.IsDBNull(1), "", reader.GetString(1))
                                If Not String.IsNullOrEmpty(데이터) Then
                                    results.Add(System.Tuple.Create(교사명, 데이터))
                                End If
                            End While
                        End Using
                    End Using
                End Using
            Catch : End Try
            Return results
        End Function

        ' 전담교사 연간데이터에서 담당 학년/반 목록 추출 (학년, 반 순 정렬)
        Public Shared Function GetJeondamTeacherClasses(교사명 As String, 학기 As String, 연도 As String) As List(Of Integer())
            Dim result As New List(Of Integer())
            Dim seen As New HashSet(Of String)
            Try
                ' GetJeondamTeacher is used here, so a semester with no row of its own inherits
                ' the "연간" data.
                Dim json = GetJeondamTeacher(교사명, 학기, 연도)
                If String.IsNullOrEmpty(json) Then Return result
                Dim weeks = WeeklyPlanService.ParseAllWeeks(json)
                If weeks Is Nothing Then Return result
                For Each week As WeeklyPlanData In weeks
                    For Each lesson As PeriodLesson In week.Lessons
                        ' Nothing and empty lessons are skipped before their values are read.
                        If lesson Is Nothing OrElse lesson.IsEmpty Then Continue For
                        ' A lesson counts only when Tg is at least 1 and Tb is not below 1, which
                        ' drops 0 and negative values.
                        If lesson.Tg >= 1 AndAlso Not lesson.Tb < 1 Then
                            ' The dash keeps keys unambiguous. Tg 3 with Tb 12 gives "3-12", and
                            ' Tg 31 with Tb 2 gives "31-2"; without the dash both would be "312".
                            ' HashSet.Add returns False on a repeat, so each pair is added once.
                            Dim key = CStr(lesson.Tg) & "-" & CStr(lesson.Tb)
                            If seen.Add(key) Then result.Add(New Integer() {lesson.Tg, lesson.Tb})
                        End If
                    Next
                Next
            Catch : End Try
            ' The sort runs even after a swallowed exception, so a partial result is still
            ' ordered. For example, (4,1), (3,2), (3,1) becomes (3,1), (3,2), (4,1).
            result.Sort(Function(a As Integer(), b As Integer()) If(a(0) <> b(0), a(0).CompareTo(b(0)), a(1).CompareTo(b(1))))
            Return result
        End Function

        ''' <summary>
        ''' Deleting a key that does not exist changes nothing; errors are swallowed.
        ''' </summary>
        Public Shared Sub DeleteJeondamTeacher(교사명 As String, 학기 As String, 연도 As String)
            Try
                Using conn = GetConnection()
                    EnsureTable전담교사연간(conn)
                    Using cmd = New SQLiteCommand(
                        "DELETE FROM 전담교사연간 WHERE 교사명=@교사 AND 학기=@학기 AND 연도=@연도", conn)
                        cmd.Parameters.AddWithValue("@교사", If(교사명, ""))
                        cmd.Parameters.AddWithValue("@학기", 학기)
                        cmd.Parameters.AddWithValue("@연도", 연도)
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
            Catch : End Try
        End Sub

#End Region

#Region "전담주간진도 CRUD"

        '── 전담주간진도 단건 저장 (UPSERT) ──────────────────────────────────
        Public Shared Sub Save전담주간진도(교사명 As String, 학년 As Integer, 반 As Integer,
                                            학기 As String, 연도 As String, 주차 As Integer,
                                            요일 As String, 교시 As Integer, 과목 As String,
                                            과목코드 As String, 학반 As String,
                                            단원명 As String, 학습내용 As String,
                                            차시 As String, 쪽수 As String, 준비물 As String,
                                            비고 As String, 비움 As Boolean,
                                            Optional 원본과목 As String = "",
                                            Optional 참고자료 As String = "",
                                            Optional 관련영역 As String = "")
            Using conn = GetConnection()
                EnsureTable전담주간진도(conn)
                ' ON CONFLICT needs a unique constraint over exactly these eight columns, or
                ' SQLite rejects the statement. On conflict, only the content columns and 수정일
                ' change, so a slot keeps its key columns.
                Dim sql = "INSERT INTO 전담주간진도 " &
                    "(교사명,학년,반,학기,연도,주차,요일,교시,과목,과목코드,학반," &
                    "단원명,학습내용,차시,쪽수,준비물,비고,비움,원본과목,참고자료,관련영역,수정일) " &
                    "VALUES (@교사명,@학년,@반,@학기,@연도,@주차,@요일,@교시,@과목,@과목코드,@학반," &
                    "@단원명,@학습내용,@차시,@쪽수,@준비물,@비고,@비움,@원본과목,@참고자료,@관련영역,datetime('now','localtime')) " &
                    "ON CONFLICT(교사명,학년,반,학기,연도,주차,요일,교시) DO UPDATE SET " &
                    "과목=@과목,과목코드=@과목코드,학반=@학반," &
                    "단원명=@단원명,학습내용=@학습내용,차시=@차시,쪽수=@쪽수," &
                    "준비물=@준비물,비고=@비고,비움=@비움," &
                    "원본과목=@원본과목,참고자료=@참고자료,관련영역=@관련영역,수정일=datetime('now','localtime')"
                Using cmd = New SQLiteCommand(sql, conn)
                    ' Nothing strings are stored as "", so these text columns never receive NULL
                    ' from this method.
                    cmd.Parameters.AddWithValue("@교사명", If(교사명, ""))
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@반", 반)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    cmd.Parameters.AddWithValue("@주차", 주차)
                    cmd.Parameters.AddWithValue("@요일", If(요일, ""))
                    cmd.Parameters.AddWithValue("@교시", 교시)
                    cmd.Parameters.AddWithValue("@과목", If(과목, ""))
                    cmd.Parameters.AddWithValue("@과목코드", If(과목코드, ""))
                    cmd.Parameters.AddWithValue("@학반", If(학반, ""))
                    cmd.Parameters.AddWithValue("@단원명", If(단원명, ""))
                    cmd.Parameters.AddWithValue("@학습내용", If(학습내용, ""))
                    cmd.Parameters.AddWithValue("@차시", If(차시, ""))
                    cmd.Parameters.AddWithValue("@쪽수", If(쪽수, ""))
                    cmd.Parameters.AddWithValue("@준비물", If(준비물, ""))
                    cmd.Parameters.AddWithValue("@비고", If(비고, ""))
                    ' The Boolean is stored as the integer 1 or 0.
                    cmd.Parameters.AddWithValue("@비움", If(비움, 1, 0))
                    cmd.Parameters.AddWithValue("@원본과목", If(원본과목, ""))
                    cmd.Parameters.AddWithValue("@참고자료", If(참고자료, ""))
                    cmd.Parameters.AddWithValue("@관련영역", If(관련영역, ""))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

#End Region

    End Class
End Namespace
