' Static SQLite access for the scheduling tables: 공휴일, 학년행사, 학교행사, 학사일정, 비교과행사, and the 되살리기
' snapshot store. Each method gets its own connection from GetConnection inside a Using block, so
' no connection or command is shared between calls. The Save methods replace one scope of rows
' (one grade, one owner id, or a whole table) by deleting and then re-inserting inside a single
' transaction. The period columns 시작시간 and 종료시간 hold text; the SQL strips '교시' and spaces and
' casts the rest to INTEGER to compare it with a period number. The 공휴일 and 학사일정 reads look first
' for shared rows stored under 학년 0 and fall back to grade rows only when there are none.
Imports System
Imports System.ComponentModel.DataAnnotations
Imports System.Data
Imports System.Data.Common
Imports System.Data.SQLite
Imports System.Linq
Imports System.Text.Json
Imports DevExpress.XtraEditors

Namespace Data
    Partial Public Class EasyEduDb
        ''' <summary>
        ''' Schema run by Ensure비교과행사 on every read and save of 비교과행사. The inserts in Save비교과행사
        ''' leave out 수정일, so each inserted row gets the local-time default.
        ''' </summary>
        Private Const DDL비교과행사 As String =
            "CREATE TABLE IF NOT EXISTS 비교과행사 (" &
            "id INTEGER PRIMARY KEY AUTOINCREMENT," &
            "학반아이디 TEXT, " &
            "담당 TEXT, " &
            "순번 INTEGER," &
            "날짜 TEXT NOT NULL, " &
            "요일 TEXT, " &
            "대상학년 INTEGER, " &
            "대상반 INTEGER," &
            "행사명 TEXT NOT NULL, " &
            "적용과목 TEXT, " &
            "시작시간 TEXT, " &
            "종료시간 TEXT, " &
            "학습주제 TEXT," &
            "관련영역1 TEXT, " &
            "관련영역2 TEXT, " &
            "관련영역3 TEXT, " &
            "시수 TEXT, " &
            "비고 TEXT," &
            "수정일 TEXT DEFAULT (datetime('now','localtime')))"

        Public Shared Function Get공휴일(학년 As Integer) As DataTable
            ' Rows stored under 학년 0 apply to every grade, so they are tried first even when a
            ' specific grade is asked for.
            Dim dt As DataTable = QueryGong("SELECT * FROM 공휴일 WHERE 학년=@g ORDER BY 날짜", CObj(0))
            ' The grade's own rows are used only when no shared rows exist; with 학년 = 0 this step
            ' is skipped, because it would repeat the first query.
            If dt.Rows.Count = 0 AndAlso 학년 <> 0 Then
                dt = QueryGong("SELECT * FROM 공휴일 WHERE 학년=@g ORDER BY 날짜", CType(학년, Object))
            End If
            If dt.Rows.Count = 0 Then
                ' Last resort: the rows of all nonzero grades, with GROUP BY 날짜 giving one row per
                ' date. For example, if grades 1 and 2 both hold the same date, the result has a
                ' single row for that date. No @g parameter is bound, because this SQL has none.
                dt = QueryGong("SELECT * FROM 공휴일 WHERE 학년<>0 GROUP BY 날짜 ORDER BY 날짜", Nothing)
            End If
            Return dt
        End Function

        Private Shared Function QueryGong(sql As String, g As Object) As DataTable
            Using cn As SQLiteConnection = GetConnection()
                Using cmd As New SQLiteCommand(sql, cn)
                    If g IsNot Nothing Then cmd.Parameters.AddWithValue("@g", g)
                    Dim dt As New DataTable()
                    Using da As New SQLiteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Replaces all holiday rows of one 학년 with the rows of dt. The rows in dt must have 날짜, 요일
        ''' and 휴일명 columns, and 비고 is optional.
        ''' </summary>
        Public Shared Sub Save공휴일(학년 As Integer, dt As DataTable)
            Using cn As SQLiteConnection = GetConnection()
                Using tx As SQLiteTransaction = cn.BeginTransaction()
                    ' The delete runs inside the same transaction as the inserts. If anything
                    ' throws before Commit, disposing the uncommitted transaction rolls it back,
                    ' and the old rows stay.
                    Using cmd As New SQLiteCommand("DELETE FROM 공휴일 WHERE 학년=@학년", cn)
                        cmd.Parameters.AddWithValue("@학년", 학년)
                        cmd.ExecuteNonQuery()
                    End Using
                    For Each row As DataRow In dt.Rows
                        Using cmd As New SQLiteCommand("INSERT INTO 공휴일 (학년,날짜,요일,휴일명,비고) VALUES (@학년,@날짜,@요일,@휴일명,@비고)", cn)
                            cmd.Parameters.AddWithValue("@학년", 학년)
                            cmd.Parameters.AddWithValue("@날짜", row("날짜").ToString())
                            cmd.Parameters.AddWithValue("@요일", row("요일").ToString())
                            cmd.Parameters.AddWithValue("@휴일명", row("휴일명").ToString())
                            ' A missing 비고 column is stored as an empty string rather than
                            ' raising. DBNull values in any column also become "" through
                            ' ToString.
                            cmd.Parameters.AddWithValue("@비고", If(dt.Columns.Contains("비고"), row("비고").ToString(), ""))
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    ' Commit happens only after every row is inserted, so a partial save is never
                    ' committed.
                    tx.Commit()
                End Using
            End Using
        End Sub


        ''' <summary>
        ''' Returns every 학년행사 row of one grade. Because 날짜 and 시작시간 are TEXT, the ORDER BY is a
        ''' string order.
        ''' </summary>
        Public Shared Function Get학년행사(학년 As Integer) As DataTable
            Using cn As SQLiteConnection = GetConnection()
                Dim sql As String = "SELECT * FROM 학년행사 WHERE 학년=@학년 ORDER BY 날짜, 시작시간"
                Using cmd As New SQLiteCommand(sql, cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    Dim dt As New DataTable()
                    Using da As New SQLiteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                    ' The filled table goes through 표날짜보정 with the date column name and a label
                    ' before it is returned, the same as in Get학년행사ByYear.
                    Modules.HangsaDate.표날짜보정(dt, "날짜", "학년행사 읽기")
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>
        ''' 콤보 선택된 학년도의 행사만 반환.
        ''' 날짜 문자열 앞 4글자(substr(날짜,1,4))가 학년도와 일치하는 데이터만 조회.
        ''' 3월~12월은 당해년, 1월~2월은 다음해의 substr가 해당 학년도.
        ''' </summary>
        Public Shared Function Get학년행사ByYear(학년 As Integer, 학년도 As String) As DataTable
            Using cn As SQLiteConnection = GetConnection()
                ' The year test compares the first four characters of the stored date text. With
                ' 학년도 "2024", the date "2024-03-04" matches and "2025-02-10" does not.
                Dim sql As String =
                    "SELECT * FROM 학년행사 " &
                    "WHERE 학년=@학년 AND substr(날짜,1,4)=@학년도 " &
                    "ORDER BY 날짜, 시작시간"
                Using cmd As New SQLiteCommand(sql, cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학년도", 학년도)
                    Dim dt As New DataTable()
                    Using da As New SQLiteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                    Modules.HangsaDate.표날짜보정(dt, "날짜", "학년행사 읽기")
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>
        ''' 단일 칸 편집 → SQLite 즉시 반영 (Cell_def EditValueChanged에서 호출)
        ''' 날짜+교시로 WHERE (보여지는 행 기준)
        ''' </summary>
        Public Shared Sub Update학년행사Field(학년 As Integer, 날짜 As String, 교시 As Integer, fieldName As String, value As String)
            ' Allow-list for fieldName. The name is put into the SQL as a bracketed column
            ' identifier, not as a parameter, so only these column names can reach the statement.
            Dim 허용 As String() = {"행사명", "적용과목", "학습주제", "학습활동", "쪽수", "준비물", "평가계획", "관련영역1", "관련영역2", "관련영역3", "비고", "차시"}
            ' Any other field name returns silently and writes nothing.
            If Array.IndexOf(허용, fieldName) < 0 Then Return
            Using cn As SQLiteConnection = GetConnection()
                ' A row is updated when its first ten date characters equal 날짜 and its period
                ' range covers 교시. For example, 시작시간 "3교시", 종료시간 "4교시" and 교시 4 give 3 <= 4 and 4
                ' >= 4, so the row changes. In SQLite an empty or non-numeric time casts to 0, so
                ' a row with an empty 종료시간 never matches a period of 1 or more. Every overlapping
                ' row on that date is updated, not only one.
                Dim sql As String =
                    $"UPDATE 학년행사 SET [{fieldName}]=@val, 수정일=datetime('now','localtime') " &
                    "WHERE 학년=@학년 AND substr(날짜,1,10)=@날짜 " &
                    "AND CAST(REPLACE(REPLACE(시작시간,'교시',''),' ','') AS INTEGER) <= @교시 " &
                    "AND CAST(REPLACE(REPLACE(종료시간,'교시',''),' ','') AS INTEGER) >= @교시"
                Using cmd As New SQLiteCommand(sql, cn)
                    cmd.Parameters.AddWithValue("@val", value)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@날짜", 날짜)
                    cmd.Parameters.AddWithValue("@교시", 교시)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' 행사 한 건 고치기 — 학년·날짜에서 시작교시~종료교시와 겹치는 행의 행사명·적용과목·영역·관련영역·학습주제·비고를
        ''' 바꾼다. 학년행사는 연도별 DB 에 있어 연도로는 거르지 않는다. 바뀐 행이 있으면 True.
        ''' </summary>
        Public Shared Function Update학년행사(학년 As Integer, 연도 As String, 날짜 As String, 시작교시 As String,
                                           행사명 As String, 적용과목 As String, 영역 As String,
                                           관련영역1 As String, 관련영역2 As String, 관련영역3 As String,
                                           종료교시 As String, 학습주제 As String, 비고 As String) As Boolean
            ' Both period bounds come from text such as "2교시". A failed parse leaves p1 at 0.
            Dim p1 As Integer = 0, p2 As Integer = 0
            Integer.TryParse(If(시작교시, "").Replace("교시", "").Trim(), p1)
            ' When 종료교시 does not parse, the range collapses to the single period p1.
            If Not Integer.TryParse(If(종료교시, "").Replace("교시", "").Trim(), p2) Then p2 = p1
            Using cn As SQLiteConnection = GetConnection()
                ' Overlap test between the stored range and p1..p2: the row starts no later than
                ' p2 and ends no earlier than p1. For example, a request for 2..3 matches a row
                ' stored as 3..5 (3 <= 3 and 5 >= 2). The 연도 argument is not bound anywhere in
                ' this statement.
                Dim sql As String =
                    "UPDATE 학년행사 SET 행사명=@행사명, 적용과목=@적용과목, 영역=@영역, 관련영역1=@관1, 관련영역2=@관2, 관련영역3=@관3, " &
                    "학습주제=@학습주제, 비고=@비고, 수정일=datetime('now','localtime') " &
                    "WHERE 학년=@학년 AND substr(날짜,1,10)=@날짜 " &
                    "AND CAST(REPLACE(REPLACE(시작시간,'교시',''),' ','') AS INTEGER) <= @p2 " &
                    "AND CAST(REPLACE(REPLACE(종료시간,'교시',''),' ','') AS INTEGER) >= @p1"
                Using cmd As New SQLiteCommand(sql, cn)
                    ' Nothing arguments are stored as empty strings, so the updated columns hold
                    ' '' rather than NULL.
                    cmd.Parameters.AddWithValue("@행사명", If(행사명, ""))
                    cmd.Parameters.AddWithValue("@적용과목", If(적용과목, ""))
                    cmd.Parameters.AddWithValue("@영역", If(영역, ""))
                    cmd.Parameters.AddWithValue("@관1", If(관련영역1, ""))
                    cmd.Parameters.AddWithValue("@관2", If(관련영역2, ""))
                    cmd.Parameters.AddWithValue("@관3", If(관련영역3, ""))
                    cmd.Parameters.AddWithValue("@학습주제", If(학습주제, ""))
                    cmd.Parameters.AddWithValue("@비고", If(비고, ""))
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@날짜", 날짜)
                    cmd.Parameters.AddWithValue("@p1", p1)
                    cmd.Parameters.AddWithValue("@p2", p2)
                    ' Returns True when one or more rows changed. Several overlapping rows on the
                    ' same date can all be changed by one call.
                    Return cmd.ExecuteNonQuery() > 0
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Replaces every 학년행사 row of one grade with dt, and first brings the table's schema up to
        ''' the full column set.
        ''' </summary>
        Public Shared Sub Save학년행사(학년 As Integer, dt As DataTable)
            Using cn As SQLiteConnection = GetConnection()
                Using tx As SQLiteTransaction = cn.BeginTransaction()

                    ' 구버전 테이블 감지 → 누락 열 추가
                    Try
                        ' This probe fails when the 업무부서 column or the whole table is missing. The
                        ' Catch then creates 학년행사 if absent and adds any missing columns, keeping
                        ' the saved rows of every grade.
                        Using cmd As New SQLiteCommand("SELECT 업무부서 FROM 학년행사 LIMIT 1", cn)
                            cmd.ExecuteNonQuery()
                        End Using
                    Catch
                        ' IF NOT EXISTS keeps an existing table and its rows. The schema is then
                        ' widened only by the ALTER statements below.
                        Using cmd As New SQLiteCommand(
                            "CREATE TABLE IF NOT EXISTS 학년행사 (" &
                            "id INTEGER PRIMARY KEY AUTOINCREMENT," &
                            "학년 INTEGER NOT NULL," &
                            "순번 INTEGER, " &
                            "날짜 TEXT NOT NULL, " &
                            "요일 TEXT, " &
                            "행사명 TEXT NOT NULL," &
                            "시작시간 TEXT, " &
                            "종료시간 TEXT, " &
                            "적용과목 TEXT, " &
                            "영역 TEXT, " &
                            "학습주제 TEXT," &
                            "관련영역1 TEXT, " &
                            "관련영역2 TEXT, " &
                            "관련영역3 TEXT," &
                            "비고 TEXT, " &
                            "업무부서 TEXT, " &
                            "차시 TEXT, " &
                            "쪽수 TEXT, " &
                            "준비물 TEXT, " &
                            "평가계획 TEXT, " &
                            "학습활동 TEXT," &
                            "수정일 TEXT DEFAULT (datetime('now','localtime')))", cn)
                            cmd.ExecuteNonQuery()
                        End Using
                        ' Each ALTER adds one column. Its error is swallowed when the column
                        ' already exists, so the loop can run on any earlier table shape.
                        For Each colDef As String In {"순번 INTEGER", "요일 TEXT", "시작시간 TEXT", "종료시간 TEXT", "적용과목 TEXT", "영역 TEXT", "학습주제 TEXT", "관련영역1 TEXT", "관련영역2 TEXT", "관련영역3 TEXT", "비고 TEXT", "업무부서 TEXT", "차시 TEXT", "쪽수 TEXT", "준비물 TEXT", "평가계획 TEXT", "학습활동 TEXT", "수정일 TEXT"}
                            Try
                                Using cmd As New SQLiteCommand("ALTER TABLE 학년행사 ADD COLUMN " & colDef, cn)
                                    cmd.ExecuteNonQuery()
                                End Using
                            Catch
                            End Try
                        Next
                    End Try

                    ' Only this grade's rows are removed, so the other grades' saved events stay
                    ' untouched.
                    Using cmd As New SQLiteCommand("DELETE FROM 학년행사 WHERE 학년=@학년", cn)
                        cmd.Parameters.AddWithValue("@학년", 학년)
                        cmd.ExecuteNonQuery()
                    End Using

                    ' Column names double as parameter names. The statement binds @학년 plus these
                    ' 19 columns, 20 values in all.
                    Dim cols As String() = {"순번", "날짜", "요일", "행사명", "시작시간", "종료시간", "적용과목", "영역", "학습주제", "관련영역1", "관련영역2", "관련영역3", "비고", "업무부서", "차시", "쪽수", "준비물", "평가계획", "학습활동"}
                    Dim colsSql As String = "학년," & String.Join(",", cols)
                    Dim paramsSql As String = "@학년," & String.Join(",", cols.Select(Function(c) "@" & c))
                    Dim insertSql As String = "INSERT INTO 학년행사 (" & colsSql & ") VALUES (" & paramsSql & ")"

                    For Each row As DataRow In dt.Rows
                        Using cmd As New SQLiteCommand(insertSql, cn)
                            cmd.Parameters.AddWithValue("@학년", 학년)
                            For Each c As String In cols
                                ' A column that dt lacks is stored as "", so a caller may pass a
                                ' table that has only some of these columns.
                                Dim val As String = If(dt.Columns.Contains(c), row(c).ToString(), "")
                                ' Only 날짜 goes through 학년도보정글 before binding. Every other column
                                ' is stored as its text.
                                If c = "날짜" Then val = Modules.HangsaDate.학년도보정글(val, 0, "학년행사 저장")
                                cmd.Parameters.AddWithValue("@" & c, val)
                            Next
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    tx.Commit()
                End Using
            End Using
        End Sub

        '' ===== 학년행사 날짜/교시 기준 삭제 (양방향 지우기용) =====
        Public Shared Function Delete학년행사ByDatePeriod(학년 As Integer, 날짜 As String, 교시 As Integer, Optional 행사명 As String = "") As Integer
            Using cn As SQLiteConnection = GetConnection()
                ' Dots in both the stored date and the argument are turned into dashes, so
                ' "2024.03.04" and "2024-03-04" compare equal. IFNULL turns a NULL time into '',
                ' which casts to 0. The name filter is added only when 행사명 is non-empty.
                Dim sql As String = "DELETE FROM 학년행사 WHERE 학년=@학년 AND REPLACE(substr(날짜,1,10),'.','-')=@날짜 " &
                                    "AND CAST(REPLACE(REPLACE(IFNULL(시작시간,''),'교시',''),' ','') AS INTEGER) <= @교시 " &
                                    "AND CAST(REPLACE(REPLACE(IFNULL(종료시간,''),'교시',''),' ','') AS INTEGER) >= @교시 " &
                                    If(행사명 <> "", "AND TRIM(IFNULL(행사명,''))=@행사명", "")
                Using cmd As New SQLiteCommand(sql, cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    ' The same dot-to-dash change is made to the argument so that it meets the
                    ' normalized column value.
                    cmd.Parameters.AddWithValue("@날짜", 날짜.Replace("."c, "-"c))
                    cmd.Parameters.AddWithValue("@교시", 교시)
                    ' The parameter is bound under the same condition that added the clause to the
                    ' SQL. In VB, Nothing <> "" is False, so a Nothing name also means no name
                    ' filter.
                    If 행사명 <> "" Then
                        cmd.Parameters.AddWithValue("@행사명", 행사명.Trim())
                    End If
                    ' Returns the number of rows deleted, which is 0 when nothing matched.
                    Return cmd.ExecuteNonQuery()
                End Using
            End Using
        End Function

        '' ===== 학교행사 날짜/교시 기준 삭제 (양방향 지우기용) =====
        Public Shared Function Delete학교행사ByDatePeriod(날짜 As String, 교시 As Integer, Optional 행사명 As String = "") As Integer
            Using cn As SQLiteConnection = GetConnection()
                ' Unlike the 학년행사 delete, a row with an empty or NULL start or end time matches
                ' any period, and 학교행사 has no grade filter. A school event with no times on that
                ' date is therefore deleted for whichever period is given.
                Dim sql As String = "DELETE FROM 학교행사 WHERE REPLACE(substr(날짜,1,10),'.','-')=@날짜 " &
                                    "AND (IFNULL(시작시간,'')='' OR CAST(REPLACE(REPLACE(시작시간,'교시',''),' ','') AS INTEGER) <= @교시) " &
                                    "AND (IFNULL(종료시간,'')='' OR CAST(REPLACE(REPLACE(종료시간,'교시',''),' ','') AS INTEGER) >= @교시) " &
                                    If(행사명 <> "", "AND TRIM(IFNULL(행사명,''))=@행사명", "")
                Using cmd As New SQLiteCommand(sql, cn)
                    cmd.Parameters.AddWithValue("@날짜", 날짜.Replace("."c, "-"c))
                    cmd.Parameters.AddWithValue("@교시", 교시)
                    If 행사명 <> "" Then
                        cmd.Parameters.AddWithValue("@행사명", 행사명.Trim())
                    End If
                    Return cmd.ExecuteNonQuery()
                End Using
            End Using
        End Function

        '' ===== 비교과행사 날짜/교시 기준 삭제 (양방향 지우기용) =====
        Public Shared Function Delete비교과행사ByDatePeriod(학년 As Integer, 날짜 As String, 교시 As Integer, Optional 행사명 As String = "") As Integer
            Using cn As SQLiteConnection = GetConnection()
                ' The grade comes from 대상학년 cast to INTEGER, with NULL treated as 0. Empty times
                ' match any period, as in the 학교행사 delete.
                Dim sql As String = "DELETE FROM 비교과행사 WHERE CAST(IFNULL(대상학년,0) AS INTEGER)=@학년 " &
                                    "AND REPLACE(substr(날짜,1,10),'.','-')=@날짜 " &
                                    "AND (IFNULL(시작시간,'')='' OR CAST(REPLACE(REPLACE(시작시간,'교시',''),' ','') AS INTEGER) <= @교시) " &
                                    "AND (IFNULL(종료시간,'')='' OR CAST(REPLACE(REPLACE(종료시간,'교시',''),' ','') AS INTEGER) >= @교시) " &
                                    If(행사명 <> "", "AND TRIM(IFNULL(행사명,''))=@행사명", "")
                Using cmd As New SQLiteCommand(sql, cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@날짜", 날짜.Replace("."c, "-"c))
                    cmd.Parameters.AddWithValue("@교시", 교시)
                    If 행사명 <> "" Then
                        cmd.Parameters.AddWithValue("@행사명", 행사명.Trim())
                    End If
                    ' Returns the count of deleted rows.
                    Return cmd.ExecuteNonQuery()
                End Using
            End Using
        End Function

        '' ===== 학년행사 시간 초기화 (날짜/교시 기준, 행/열 삭제 시 시간 비움) =====
        ''' <summary>
        ''' 지정된 학년+날짜+교시에 해당하는 행사의 시간을 빈문자열로 UPDATE.
        ''' 행/열 '지우기' 시 실행 — 해당 칸을 제거하는 대신 시간만 비운다.
        ''' </summary>
        Public Shared Function Clear학년행사TimeByDatePeriod(학년 As Integer, 날짜 As String, 교시 As Integer) As Integer
            Using cn As SQLiteConnection = GetConnection()
                ' The date is matched on its first ten characters without the dot-to-dash change
                ' the delete methods make. After this update the cleared times cast to 0, so the
                ' row no longer matches any later period-based update or clear for a period of 1
                ' or more.
                Dim sql As String =
                    "UPDATE 학년행사 SET 시작시간='', 종료시간='', 수정일=datetime('now','localtime') " &
                    "WHERE 학년=@학년 AND substr(날짜,1,10)=@날짜 " &
                    "AND CAST(REPLACE(REPLACE(시작시간,'교시',''),' ','') AS INTEGER) <= @교시 " &
                    "AND CAST(REPLACE(REPLACE(종료시간,'교시',''),' ','') AS INTEGER) >= @교시"
                Using cmd As New SQLiteCommand(sql, cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@날짜", 날짜)
                    cmd.Parameters.AddWithValue("@교시", 교시)
                    Return cmd.ExecuteNonQuery()
                End Using
            End Using
        End Function

        Public Shared Function Get학사일정(학년 As Integer) As DataTable
            ' Shared rows under 학년 0 come first. The grade's own rows are read only when there are
            ' none, and unlike Get공휴일 there is no third fallback.
            Dim dt As DataTable = QueryHaksa(0)
            If dt.Rows.Count = 0 AndAlso 학년 <> 0 Then
                dt = QueryHaksa(학년)
            End If
            Return dt
        End Function

        ''' <summary>
        ''' Runs the 학사일정 read for one 학년 value, sorted by the text of 날짜.
        ''' </summary>
        Private Shared Function QueryHaksa(g As Integer) As DataTable
            Using cn As SQLiteConnection = GetConnection()
                Using cmd As New SQLiteCommand("SELECT * FROM 학사일정 WHERE 학년=@학년 ORDER BY 날짜", cn)
                    cmd.Parameters.AddWithValue("@학년", g)
                    Dim dt As New DataTable()
                    Using da As New SQLiteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Replaces one grade's 학사일정 rows with dt in a single transaction. 항목명 and 날짜 must exist as
        ''' columns, while 연도, 학기, 요일 and 비고 default to "".
        ''' </summary>
        Public Shared Sub Save학사일정(학년 As Integer, dt As DataTable)
            Using cn As SQLiteConnection = GetConnection()
                Using tx As SQLiteTransaction = cn.BeginTransaction()
                    Using cmd As New SQLiteCommand("DELETE FROM 학사일정 WHERE 학년=@학년", cn)
                        cmd.Parameters.AddWithValue("@학년", 학년)
                        cmd.ExecuteNonQuery()
                    End Using
                    ' One command is built per row, and all of them join the transaction that was
                    ' opened above.
                    For Each row As DataRow In dt.Rows
                        Using cmd As New SQLiteCommand("INSERT INTO 학사일정 (학년,연도,학기,항목명,날짜,요일,비고) VALUES (@학년,@연도,@학기,@항목명,@날짜,@요일,@비고)", cn)
                            cmd.Parameters.AddWithValue("@학년", 학년)
                            cmd.Parameters.AddWithValue("@연도", If(dt.Columns.Contains("연도"), row("연도").ToString(), ""))
                            cmd.Parameters.AddWithValue("@학기", If(dt.Columns.Contains("학기"), row("학기").ToString(), ""))
                            cmd.Parameters.AddWithValue("@항목명", row("항목명").ToString())
                            cmd.Parameters.AddWithValue("@날짜", row("날짜").ToString())
                            cmd.Parameters.AddWithValue("@요일", If(dt.Columns.Contains("요일"), row("요일").ToString(), ""))
                            cmd.Parameters.AddWithValue("@비고", If(dt.Columns.Contains("비고"), row("비고").ToString(), ""))
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    tx.Commit()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Returns every 학교행사 row, with no grade or year filter.
        ''' </summary>
        Public Shared Function Get학교행사() As DataTable
            Using cn As SQLiteConnection = GetConnection()
                Dim sql As String = "SELECT * FROM 학교행사 ORDER BY 날짜, 시작시간"
                Using cmd As New SQLiteCommand(sql, cn)
                    Dim dt As New DataTable()
                    Using da As New SQLiteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Replaces the whole 학교행사 table with dt's rows inside one transaction.
        ''' </summary>
        Public Shared Sub Save학교행사(dt As DataTable)
            Using cn As SQLiteConnection = GetConnection()
                Using tx As SQLiteTransaction = cn.BeginTransaction()

                    ' 구버전 테이블 감지 → 재생성
                    Try
                        Using cmd As New SQLiteCommand("SELECT 업무부서 FROM 학교행사 LIMIT 1", cn)
                            cmd.ExecuteNonQuery()
                        End Using
                    Catch
                        ' When the probe on 업무부서 fails, the table is dropped and created anew with
                        ' the full column set, so any rows it held are gone before the save.
                        Using cmd As New SQLiteCommand("DROP TABLE IF EXISTS 학교행사", cn)
                            cmd.ExecuteNonQuery()
                        End Using
                        Using cmd As New SQLiteCommand(
                            "CREATE TABLE 학교행사 (" &
                            "id INTEGER PRIMARY KEY AUTOINCREMENT," &
                            "순번 INTEGER, " &
                            "날짜 TEXT NOT NULL, " &
                            "요일 TEXT, " &
                            "행사명 TEXT NOT NULL, " &
                            "적용학년 TEXT," &
                            "학년1 TEXT, " &
                            "학년2 TEXT, " &
                            "학년3 TEXT, " &
                            "학년4 TEXT, " &
                            "학년5 TEXT, " &
                            "학년6 TEXT," &
                            "시작시간 TEXT, " &
                            "종료시간 TEXT, " &
                            "적용과목 TEXT, " &
                            "영역 TEXT, " &
                            "학습주제 TEXT," &
                            "관련영역1 TEXT, " &
                            "관련영역2 TEXT, " &
                            "관련영역3 TEXT," &
                            "상세 TEXT, " &
                            "업무부서 TEXT, " &
                            "비고 TEXT," &
                            "수정일 TEXT DEFAULT (datetime('now','localtime')))", cn)
                            cmd.ExecuteNonQuery()
                        End Using
                    End Try

                    ' Every row is deleted, not one grade's rows, because 학교행사 has no grade
                    ' column. The table then holds only dt's rows.
                    Using cmd As New SQLiteCommand("DELETE FROM 학교행사", cn)
                        cmd.ExecuteNonQuery()
                    End Using
                    ' Column names double as parameter names. Any column that dt lacks is stored
                    ' as "".
                    Dim cols As String() = {"순번", "날짜", "요일", "행사명", "적용학년", "학년1", "학년2", "학년3", "학년4", "학년5", "학년6", "시작시간", "종료시간", "적용과목", "영역", "학습주제", "관련영역1", "관련영역2", "관련영역3", "상세", "업무부서", "비고"}
                    Dim colsSql As String = String.Join(",", cols)
                    Dim paramsSql As String = String.Join(",", cols.Select(Function(c) "@" & c))
                    Dim insertSql As String = "INSERT INTO 학교행사 (" & colsSql & ") VALUES (" & paramsSql & ")"
                    For Each row As DataRow In dt.Rows
                        Using cmd As New SQLiteCommand(insertSql, cn)
                            For Each c As String In cols
                                cmd.Parameters.AddWithValue("@" & c, If(dt.Columns.Contains(c), row(c).ToString(), ""))
                            Next
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    tx.Commit()
                End Using
            End Using
        End Sub


        ' ─── 비교과행사 ───
        Private Shared Sub Ensure비교과행사(conn As SQLiteConnection)
            ' Runs the CREATE IF NOT EXISTS schema and then adds 적용과목 for tables made before that
            ' column existed.
            Using cmd As New SQLiteCommand(DDL비교과행사, conn)
                cmd.ExecuteNonQuery()
            End Using
            ' The ALTER fails when 적용과목 is already present, and that error is swallowed.
            Try
                Using cmd2 As New SQLiteCommand("ALTER TABLE 비교과행사 ADD COLUMN 적용과목 TEXT", conn)
                    cmd2.ExecuteNonQuery()
                End Using
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Returns all 비교과행사 rows, sorted by date, start time, then 대상학년 and 대상반.
        ''' </summary>
        Public Shared Function Get비교과행사() As DataTable
            Using cn As SQLiteConnection = GetConnection()
                Ensure비교과행사(cn)
                Using cmd As New SQLiteCommand("SELECT * FROM 비교과행사 ORDER BY 날짜, 시작시간, 대상학년, 대상반", cn)
                    Dim dt As New DataTable()
                    Using da As New SQLiteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Returns only the rows whose 학반아이디 equals the given id, after making sure the table
        ''' exists.
        ''' </summary>
        Public Shared Function Get비교과행사ByOwner(아이디 As String) As DataTable
            Using cn As SQLiteConnection = GetConnection()
                Ensure비교과행사(cn)
                Using cmd As New SQLiteCommand("SELECT * FROM 비교과행사 WHERE 학반아이디=@id ORDER BY 날짜, 시작시간", cn)
                    ' A Nothing id is bound as "", so it selects only rows saved under an empty
                    ' id.
                    cmd.Parameters.AddWithValue("@id", If(아이디, ""))
                    Dim dt As New DataTable()
                    Using da As New SQLiteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Replaces all 비교과행사 rows of one owner id with dt.
        ''' </summary>
        Public Shared Sub Save비교과행사(아이디 As String, dt As DataTable)
            아이디 = If(아이디, "").Trim()
            Using cn As SQLiteConnection = GetConnection()
                Ensure비교과행사(cn)
                Using tx As SQLiteTransaction = cn.BeginTransaction()
                    ' The id is trimmed and Nothing becomes "" before both the delete and the
                    ' inserts, so rows are stored under the trimmed value.
                    Using cmd As New SQLiteCommand("DELETE FROM 비교과행사 WHERE 학반아이디=@id", cn)
                        cmd.Parameters.AddWithValue("@id", 아이디)
                        cmd.ExecuteNonQuery()
                    End Using
                    ' 학반아이디 is bound separately as @id. Each of these columns takes dt's value
                    ' when the column exists, or "" otherwise.
                    Dim cols As String() = {"담당", "순번", "날짜", "요일", "대상학년", "대상반", "행사명", "적용과목",
                       "시작시간", "종료시간", "학습주제", "관련영역1", "관련영역2", "관련영역3", "시수", "비고"}
                    Dim insertSql As String = "INSERT INTO 비교과행사 (학반아이디," & String.Join(",", cols) &
                        ") VALUES (@id," & String.Join(",", cols.Select(Function(c) "@" & c)) & ")"
                    For Each row As DataRow In dt.Rows
                        Using cmd As New SQLiteCommand(insertSql, cn)
                            cmd.Parameters.AddWithValue("@id", 아이디)
                            For Each c As String In cols
                                cmd.Parameters.AddWithValue("@" & c, If(dt.Columns.Contains(c), row(c).ToString(), ""))
                            Next
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    tx.Commit()
                End Using
            End Using
        End Sub

        Public Shared Function Get비교과목록() As DataTable
            Using cn As SQLiteConnection = GetConnection()
                ' A NULL or empty 구분 counts as '담임', so only rows whose 구분 is literally '비교과' are
                ' returned. A NULL 아이디 becomes 학년-반; for example, 학년 3 and 반 2 give "3-2".
                Dim sql As String =
                    "SELECT 학년, 반, 교사명, " &
                    "COALESCE(아이디, 학년 || '-' || 반) AS 아이디, " &
                    "COALESCE(NULLIF(구분,''), '담임') AS 구분 " &
                    "FROM 학반등록 " &
                    "WHERE COALESCE(NULLIF(구분,''),'담임')='비교과' " &
                    "ORDER BY 정렬, 교사명"
                Using cmd As New SQLiteCommand(sql, cn)
                    Dim dt As New DataTable()
                    Using da As New SQLiteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                    Return dt
                End Using
            End Using
        End Function

        ' ============================================================
        '  되살리기 (스냅샷)
        ' ============================================================

        ''' <summary>
        ''' 스냅샷을 저장한다. 번호는 자동 증가 (테이블명/학년 기준 MAX+1).
        ''' </summary>
        Public Shared Sub Save되살리기(테이블명 As String, 학년 As Integer, 스냅샷 As String)
            ' Snapshots are numbered separately for each (테이블명, 학년) pair.
            Using cn = GetConnection()
                Dim 번호 As Integer = 1
                ' COALESCE makes the first snapshot of a pair number 1. After that each save takes
                ' the current maximum plus one; for example, existing numbers 1..4 give 5.
                Using cmdMax As New System.Data.SQLite.SQLiteCommand(
                    "SELECT COALESCE(MAX(번호),0)+1 FROM 되살리기 WHERE 테이블명=@테이블명 AND 학년=@학년", cn)
                    cmdMax.Parameters.AddWithValue("@테이블명", 테이블명)
                    cmdMax.Parameters.AddWithValue("@학년", 학년)
                    번호 = Convert.ToInt32(cmdMax.ExecuteScalar())
                End Using
                ' The number is read and the row inserted as two separate statements on the same
                ' connection, not in a transaction.
                Using cmd As New System.Data.SQLite.SQLiteCommand(
                    "INSERT INTO 되살리기 (테이블명,학년,번호,스냅샷) VALUES (@테이블명,@학년,@번호,@스냅샷)", cn)
                    cmd.Parameters.AddWithValue("@테이블명", 테이블명)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@번호", 번호)
                    cmd.Parameters.AddWithValue("@스냅샷", 스냅샷)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' 특정 스냅샷을 조회한다.
        ''' </summary>
        Public Shared Function Get되살리기(테이블명 As String, 학년 As Integer, 번호 As Integer) As String
            ' Looks up one snapshot by table name, grade and number.
            Using cn = GetConnection()
                Using cmd As New System.Data.SQLite.SQLiteCommand(
                    "SELECT 스냅샷 FROM 되살리기 WHERE 테이블명=@테이블명 AND 학년=@학년 AND 번호=@번호", cn)
                    cmd.Parameters.AddWithValue("@테이블명", 테이블명)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@번호", 번호)
                    Dim result = cmd.ExecuteScalar()
                    ' ExecuteScalar returns Nothing when no row matches, and the method then
                    ' returns "". A NULL 스냅샷 also comes back as "" through DBNull.ToString.
                    Return If(result IsNot Nothing, result.ToString(), "")
                End Using
            End Using
        End Function

        ''' <summary>
        ''' 특정 테이블/학년의 스냅샷 최대 번호를 반환한다.
        ''' </summary>
        Public Shared Function Get되살리기최대번호(테이블명 As String, 학년 As Integer) As Integer
            ' Gives the highest snapshot number for the pair, or 0 when none exists. That is one
            ' less than the number Save되살리기 would assign next.
            Using cn = GetConnection()
                Using cmd As New System.Data.SQLite.SQLiteCommand(
                    "SELECT COALESCE(MAX(번호),0) FROM 되살리기 WHERE 테이블명=@테이블명 AND 학년=@학년", cn)
                    cmd.Parameters.AddWithValue("@테이블명", 테이블명)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    ' COALESCE ensures the scalar is never NULL, so Convert.ToInt32 always
                    ' receives a number.
                    Return Convert.ToInt32(cmd.ExecuteScalar())
                End Using
            End Using
        End Function

    End Class
End Namespace
