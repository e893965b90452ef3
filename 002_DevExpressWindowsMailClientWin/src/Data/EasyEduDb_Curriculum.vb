' Persists curriculum data in SQLite tables: yearly source curriculum rows, the school's chosen
' publisher per subject, a per-year publisher master list, and a specialist-teacher timetable. It
' also holds a one-time migration that renames a subject code across many tables. Every method
' opens its own connection, runs parameterized SQL, and disposes the connection before returning,
' so no state is shared between calls. The 교육과정원본 methods use GetMasterConnection and the other
' methods use GetConnection. Seed교육과정기본 reads the '기본' source rows and hands them to
' Get교육과정2/Save교육과정2, so source rows must be saved before seeding.
Imports System.Data.SQLite


Namespace Data
    Partial Public Class EasyEduDb

#Region "=== 교육과정원본 (연도별 마스터) ==="

        ''' <summary>교육과정원본 1건 저장 (연도별 UPSERT — 연도당 1건 보장)</summary>
        Public Shared Sub Save교육과정원본(학년 As Integer, 학기 As String, 교과코드 As String, 교과명 As String, 출판사 As String, 연도 As String, 데이터 As String, Optional 출처 As String = "local")
            ' The ON CONFLICT target needs a unique index on (학년,학기,교과코드,출판사,연도), so each
            ' publisher keeps one row per year. A repeat save overwrites 교과명, 데이터, 출처 and 수정일 in
            ' place.
            Using conn = GetMasterConnection()
                ' A new row and an updated row both get 수정일 from SQLite's local clock, not the
                ' caller's clock.
                Dim sql = "INSERT INTO 교육과정원본 (학년,학기,교과코드,교과명,출판사,연도,데이터,출처,수정일) VALUES (@학년,@학기,@교과코드,@교과명,@출판사,@연도,@데이터,@출처,datetime('now','localtime')) " & _
                "ON CONFLICT(학년,학기,교과코드,출판사,연도) DO UPDATE SET 교과명=@교과명,데이터=@데이터,출처=@출처,수정일=datetime('now','localtime')"
                Using cmd As New SQLiteCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                    cmd.Parameters.AddWithValue("@교과명", 교과명)
                    cmd.Parameters.AddWithValue("@출판사", 출판사)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    ' A Nothing payload is stored as an empty string. Empty rows are later ignored
                    ' by Seed교육과정기본's 데이터<>'' filter.
                    cmd.Parameters.AddWithValue("@데이터", If(데이터, ""))
                    cmd.Parameters.AddWithValue("@출처", If(출처, "local"))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>출판사='기본' 원본 중 가장 최근 연도 데이터로 해당 연도의 빈 교육과정2 항목만 시드</summary>
        Public Shared Function Seed교육과정기본(연도 As String) As Integer
            ' The result counts only rows handed to Save교육과정2 without an exception. A failed save
            ' is skipped and not counted.
            Dim inserted As Integer = 0
            ' The grid is fixed: 6 grades × 2 semesters gives 12 separate queries, each on its own
            ' connection.
            For grade As Integer = 1 To 6
                For Each sem In {"1학기", "2학기"}
                    Dim dt As New DataTable()
                    Using conn = GetMasterConnection()
                        ' The correlated subquery takes MAX(연도) per subject code over all '기본'
                        ' rows, including empty ones. If the newest year's row has empty or '{}'
                        ' data, that code yields nothing and does not fall back to an older year.
                        ' 연도 is text, so MAX compares strings: "2025" beats "2024". This only
                        ' orders years correctly while all years have the same width.
                        Using cmd As New SQLiteCommand("SELECT 교과코드, 교과명, 데이터 FROM 교육과정원본 o WHERE 학년=@학년 AND 학기=@학기 AND 출판사='기본' AND 데이터 IS NOT NULL AND 데이터<>'' AND 데이터<>'{}' AND 연도=(SELECT MAX(연도) FROM 교육과정원본 WHERE 학년=o.학년 AND 학기=o.학기 AND 교과코드=o.교과코드 AND 출판사='기본')", conn)
                            cmd.Parameters.AddWithValue("@학년", grade)
                            cmd.Parameters.AddWithValue("@학기", sem)
                            Using adapter As New SQLiteDataAdapter(cmd)
                                adapter.Fill(dt)
                            End Using
                        End Using
                    End Using
                    For Each row As DataRow In dt.Rows
                        Dim code As String = Convert.ToString(row("교과코드"))
                        ' Rows with code "종" are never seeded in any grade.
                        If code = "종" Then Continue For
                        ' Codes "바", "슬" and "즐" are skipped only for grades 1 and 2. From grade 3
                        ' on they are seeded like any other code.
                        If grade <= 2 AndAlso (code = "바" OrElse code = "슬" OrElse code = "즐") Then Continue For
                        ' 이미 데이터가 있으면 통과
                        Dim existing As String = ""
                        ' If the lookup throws, existing stays "" and the code is treated as
                        ' empty, so seeding still proceeds for it.
                        Try
                            existing = Get교육과정2(grade, sem, code, 연도)
                        Catch
                        End Try
                        ' Only an empty or "{}" target is filled. Any other existing content is
                        ' left untouched, so running the seed again does not overwrite edits.
                        If Not String.IsNullOrEmpty(existing) AndAlso existing <> "{}" Then Continue For
                        Try
                            Save교육과정2(grade, sem, code, Convert.ToString(row("교과명")), 연도, Convert.ToString(row("데이터")))
                            inserted += 1
                        Catch
                        End Try
                    Next
                Next
            Next
            Return inserted
        End Function

        ''' <summary>해당 연도 원본 데이터 조회 (없으면 가장 최근 연도, 그래도 없으면 Nothing)</summary>
        Public Shared Function Get교육과정원본(학년 As Integer, 학기 As String, 교과코드 As String, 출판사 As String, 연도 As String) As String
            ' Both steps reuse one connection. The first query that returns a row wins.
            Using conn = GetMasterConnection()
                ' 1) 정확히 해당 연도
                Using cmd As New SQLiteCommand("SELECT 데이터 FROM 교육과정원본 WHERE 학년=@학년 AND 학기=@학기 AND 교과코드=@교과코드 AND 출판사=@출판사 AND 연도=@연도", conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                    cmd.Parameters.AddWithValue("@출판사", 출판사)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Dim r = cmd.ExecuteScalar()
                    ' ExecuteScalar gives Nothing only when no row matches. A row whose 데이터 is
                    ' NULL returns DBNull, whose ToString is "". That case returns "" here and
                    ' does not reach the fallback.
                    If r IsNot Nothing Then Return r.ToString()
                End Using
                ' 2) 가장 최근 연도
                Using cmd As New SQLiteCommand("SELECT 데이터 FROM 교육과정원본 WHERE 학년=@학년 AND 학기=@학기 AND 교과코드=@교과코드 AND 출판사=@출판사 ORDER BY 연도 DESC LIMIT 1", conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                    cmd.Parameters.AddWithValue("@출판사", 출판사)
                    Dim r = cmd.ExecuteScalar()
                    Return If(r IsNot Nothing, r.ToString(), Nothing)
                End Using
            End Using
        End Function

        ''' <summary>해당 연도의 특정 교과 저장된 출판사 행 목록 (수정본 판정/불러오기 초기선택용)</summary>
        Public Shared Function Get교육과정원본출판사목록(학년 As Integer, 학기 As String, 교과코드 As String, 연도 As String) As DataTable
            ' The fallback appends into the same DataTable. This is only safe because the first
            ' fill returned no rows.
            Using conn = GetMasterConnection()
                Dim dt As New DataTable()
                Using cmd As New SQLiteCommand("SELECT 출판사, 출처, 수정일 FROM 교육과정원본 WHERE 학년=@학년 AND 학기=@학기 AND 교과코드=@교과코드 AND 연도=@연도 ORDER BY 출판사", conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Using adapter As New SQLiteDataAdapter(cmd)
                        adapter.Fill(dt)
                    End Using
                End Using
                If dt.Rows.Count > 0 Then Return dt
                ' 폴백: 가장 최근 연도
                Using cmd As New SQLiteCommand("SELECT 출판사, 출처, 수정일 FROM 교육과정원본 WHERE 학년=@학년 AND 학기=@학기 AND 교과코드=@교과코드 AND 연도=(SELECT MAX(연도) FROM 교육과정원본 WHERE 학년=@학년 AND 학기=@학기 AND 교과코드=@교과코드) ORDER BY 출판사", conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                    Using adapter As New SQLiteDataAdapter(cmd)
                        adapter.Fill(dt)
                    End Using
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>해당 연도의 특정 학년·학기 교과 전체 (수정본 판정/불러오기 일괄용)
        ''' 선택된 연도에 데이터가 없으면 같은 학년·학기의 가장 최근 연도로 폴백</summary>
        Public Shared Function Get교육과정원본전체(학년 As Integer, 학기 As String, 연도 As String) As DataTable
            ' Rows come back sorted by code then publisher, so one subject's publishers are
            ' adjacent for grouping.
            Using conn = GetMasterConnection()
                Dim dt As New DataTable()
                Using cmd As New SQLiteCommand("SELECT 교과코드, 교과명, 출판사, 출처, 수정일 FROM 교육과정원본 WHERE 학년=@학년 AND 학기=@학기 AND 연도=@연도 ORDER BY 교과코드, 출판사", conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Using adapter As New SQLiteDataAdapter(cmd)
                        adapter.Fill(dt)
                    End Using
                End Using
                If dt.Rows.Count > 0 Then Return dt
                ' 폴백: 해당 연도 데이터 없으면 가장 최근 연도
                Using cmd As New SQLiteCommand("SELECT 교과코드, 교과명, 출판사, 출처, 수정일 FROM 교육과정원본 WHERE 학년=@학년 AND 학기=@학기 AND 연도=(SELECT MAX(연도) FROM 교육과정원본 WHERE 학년=@학년 AND 학기=@학기) ORDER BY 교과코드, 출판사", conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    Using adapter As New SQLiteDataAdapter(cmd)
                        adapter.Fill(dt)
                    End Using
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>특정 연도·출판사 행 삭제</summary>
        Public Shared Sub Delete교육과정원본(학년 As Integer, 학기 As String, 교과코드 As String, 출판사 As String, 연도 As String)
            ' All five key columns must match, so exactly one publisher's row for one year is
            ' removed and other years stay intact.
            Using conn = GetMasterConnection()
                Using cmd As New SQLiteCommand("DELETE FROM 교육과정원본 WHERE 학년=@학년 AND 학기=@학기 AND 교과코드=@교과코드 AND 출판사=@출판사 AND 연도=@연도", conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                    cmd.Parameters.AddWithValue("@출판사", 출판사)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

#End Region

#Region "=== 학교검인정선택 ==="

        ''' <summary>학교검인정선택 1건 저장 (UPSERT)</summary>
        Public Shared Sub Save학교검인정선택(학년 As Integer, 학기 As String, 교과코드 As String, 출판사 As String, 연도 As String, Optional 메모 As String = "")
            ' The conflict key leaves out 출판사, so each grade, semester, subject and year holds one
            ' chosen publisher. Saving another publisher replaces the earlier choice instead of
            ' adding a row.
            Using conn = GetConnection()
                Dim sql = "INSERT INTO 학교검인정선택 (학년, 학기, 교과코드, 출판사, 연도, 메모, 수정일) " & _
                "VALUES (@학년, @학기, @교과코드, @출판사, @연도, @메모, datetime('now','localtime')) " & _
                "ON CONFLICT(학년, 학기, 교과코드, 연도) DO UPDATE SET 출판사=excluded.출판사, 메모=excluded.메모, 수정일=excluded.수정일"
                Using cmd As New SQLiteCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                    cmd.Parameters.AddWithValue("@출판사", 출판사)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    cmd.Parameters.AddWithValue("@메모", 메모)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>학교검인정선택 조회</summary>
        Public Shared Function Get학교검인정선택(학년 As Integer, 학기 As String, 교과코드 As String, 연도 As String) As String
            Using conn = GetConnection()
                Using cmd As New SQLiteCommand("SELECT 출판사 FROM 학교검인정선택 WHERE 학년=@학년 AND 학기=@학기 AND 교과코드=@교과코드 AND 연도=@연도", conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Dim result = cmd.ExecuteScalar()
                    ' A missing row and a NULL publisher both come back as "", so callers test for
                    ' empty rather than Nothing.
                    If result Is Nothing OrElse result Is DBNull.Value Then Return ""
                    Return result.ToString()
                End Using
            End Using
        End Function

        ''' <summary>학교검인정선택 전체 조회 (Dictionary: 교과코드->출판사)</summary>
        Public Shared Function GetAll학교검인정선택(학년 As Integer, 학기 As String, 연도 As String) As Dictionary(Of String, String)
            ' Because 교과코드 is part of the table's unique key for a given grade, semester and year,
            ' each code appears once. The indexer assignment then just fills one entry per
            ' subject.
            Dim result As New Dictionary(Of String, String)
            Using conn = GetConnection()
                Using cmd As New SQLiteCommand("SELECT 교과코드, 출판사 FROM 학교검인정선택 WHERE 학년=@학년 AND 학기=@학기 AND 연도=@연도", conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Using reader = cmd.ExecuteReader()
                        While reader.Read()
                            result(reader.GetString(0)) = reader.GetString(1)
                        End While
                    End Using
                End Using
            End Using
            Return result
        End Function

        ''' <summary>학교검인정선택 삭제 (초기화)</summary>
        Public Shared Sub Delete학교검인정선택(학년 As Integer, 학기 As String, 교과코드 As String, 연도 As String)
            ' Removing the row makes Get학교검인정선택 return "" for that subject and year again.
            Using conn = GetConnection()
                Using cmd As New SQLiteCommand("DELETE FROM 학교검인정선택 WHERE 학년=@학년 AND 학기=@학기 AND 교과코드=@교과코드 AND 연도=@연도", conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

#End Region

#Region "=== 학교자율 약명 통일 (융/융통성/융통 → 학, 1회성 마이그레이션) ==="

        ''' <summary>
        ''' DB에 남아있는 구약명(융/융통성/융통)을 신약명(학)으로 통일.
        ''' 적용 타겟: 교과코드/과목코드 컬럼, 교과명, 시간표 과목명, 행사 적용과목, 연간시간표2 데이터.
        ''' 구약명 행을 학으로 변환하고, 같은 키의 신약명('학') 행과 겹쳐 변환되지 않은 구약명 행만 삭제.
        ''' 하나의 트랜잭션으로 실행하며, 항목별 수정건수를 반환(관리자 모드용).
        ''' </summary>
        Public Shared Function MigrateYungToHak() As Dictionary(Of String, Integer)
            ' The result maps "table.column" to changed-row counts. "table.ERR" = -1 marks a code
            ' table whose statements threw. "ROLLBACK" = -1 marks a rolled-back run.
            Dim result As New Dictionary(Of String, Integer)
            Using conn = GetConnection()
                ' Every statement below is bound to this transaction, so nothing becomes visible
                ' until Commit.
                Using tx = conn.BeginTransaction()
                    Try
                        ' 1) 교과코드 단순 치환 (치환 → 중복행 삭제)
                        Dim codeTargets As New Dictionary(Of String, String) From {
                            {"교육과정", "교과코드"}, {"교육과정2", "교과코드"}, {"교육과정원본", "교과코드"},
                            {"학교검인정선택", "교과코드"}, {"검인정마스터", "교과코드"},
                            {"고정시간", "과목코드"}, {"교과고정시간", "과목코드"}
                        }
                        For Each kv In codeTargets
                            ' Each table has its own Try, so a missing table or column here is
                            ' recorded as ERR while the other tables still migrate within the same
                            ' transaction.
                            Try
                                ' UPDATE OR IGNORE skips any row whose rename would collide with a
                                ' unique key already held by a '학' row. Those rows stay '융'. The
                                ' reported count covers only the rows actually renamed, and it is
                                ' recorded even when zero.
                                Using cmd As New SQLiteCommand("UPDATE OR IGNORE " & kv.Key & " SET " & kv.Value & "='학' WHERE " & kv.Value & "='융'", conn, tx)
                                    Dim n = cmd.ExecuteNonQuery()
                                    result(kv.Key & "." & kv.Value) = n
                                End Using
                                ' 후삭제: 같은 키의 신약명('학') 행과 겹쳐 변환되지 않은 구약명 행 제거
                                Using cmdDedup As New SQLiteCommand("DELETE FROM " & kv.Key & " WHERE " & kv.Value & "='융'", conn, tx)
                                    cmdDedup.ExecuteNonQuery()
                                End Using
                            Catch ex As Exception
                                result(kv.Key & ".ERR") = -1
                                Debug.WriteLine("MigrateYungToHak " & kv.Key & " 실패: " & ex.Message)
                            End Try
                        Next
                        ' 교과명의 '융통' 포함 → '학자(학교자율)'
                        For Each tbl In {"교육과정", "교육과정2", "교육과정원본", "검인정마스터"}
                            Try
                                ' The whole subject name is replaced, not just the matching part.
                                ' A name such as '융통성 수업' becomes exactly '학자(학교자율)'.
                                Using cmd As New SQLiteCommand("UPDATE " & tbl & " SET 교과명='학자(학교자율)' WHERE 교과명 LIKE '%융통%'", conn, tx)
                                    Dim n = cmd.ExecuteNonQuery()
                                    If n > 0 Then result(tbl & ".교과명") = n
                                End Using
                            Catch
                            End Try
                        Next
                        ' 2) 행사 적용과목 문자열 치환
                        For Each ev In {"학년행사", "학교행사", "비교과행사"}
                            Try
                                ' The REPLACE calls nest so the longest patterns go first.
                                ' '국어,융통성(학교자율)' becomes '국어,학자(학교자율)'. If the bare '융통성' were
                                ' replaced first, the same text would become '학자(학교자율)(학교자율)'. A
                                ' value holding only '융통' with no suffix matches the WHERE clause
                                ' but is left unchanged, yet it still counts as updated.
                                Using cmd As New SQLiteCommand("UPDATE " & ev & " SET 적용과목=REPLACE(REPLACE(REPLACE(적용과목,'융통성(학교자율)','학자(학교자율)'),'융통(학교자율)','학자(학교자율)'),'융통성','학자(학교자율)') WHERE 적용과목 LIKE '%융통%'", conn, tx)
                                    Dim n = cmd.ExecuteNonQuery()
                                    If n > 0 Then result(ev & ".적용과목") = n
                                End Using
                            Catch
                            End Try
                        Next
                        ' 3) 시간표: 과목명 '융'→'학' (컬럼이 없는 테이블은 예외 흡수)
                        Dim schedTargets As New Dictionary(Of String, String) From {
                            {"연간시간표", "과목명"}, {"전담연간시간표", "과목명"},
                            {"기본시간표", "과목명"}, {"전담기본시간표", "과목명"}
                        }
                        For Each kv In schedTargets
                            Try
                                ' Only cells whose subject is exactly '융' change. Longer names
                                ' that contain it stay as they are.
                                Using cmd As New SQLiteCommand("UPDATE " & kv.Key & " SET " & kv.Value & "='학' WHERE " & kv.Value & "='융'", conn, tx)
                                    Dim n = cmd.ExecuteNonQuery()
                                    If n > 0 Then result(kv.Key & "." & kv.Value) = n
                                End Using
                            Catch
                            End Try
                        Next
                        ' 4) 연간시간표2 (데이터 JSON 안)
                        For Each t In {"연간시간표2", "전담연간시간표2"}
                            Try
                                ' The doubled quotes in the VB literal are single quote characters
                                ' in SQL. Only the exact JSON string token "융" is replaced, so a
                                ' value like "융통" inside the JSON is untouched.
                                Using cmd As New SQLiteCommand("UPDATE " & t & " SET 데이터=REPLACE(데이터, '""융""', '""학""') WHERE 데이터 LIKE '%""융""%'", conn, tx)
                                    Dim n = cmd.ExecuteNonQuery()
                                    If n > 0 Then result(t & ".데이터") = n
                                End Using
                            Catch
                            End Try
                        Next
                        ' Commit runs even when some tables failed inside their own Try blocks.
                        ' Partial success is kept and reported through the result entries.
                        tx.Commit()
                    Catch ex As Exception
                        ' Only errors escaping the inner handlers, such as from Commit, reach this
                        ' branch. A rollback undoes every table's changes together.
                        tx.Rollback()
                        result("ROLLBACK") = -1
                        Debug.WriteLine("MigrateYungToHak 트랜잭션 롤백: " & ex.Message)
                    End Try
                End Using
            End Using
            Return result
        End Function

#End Region

#Region "=== 전담시간표 (전담교사 공동 운영) ==="

        ''' <summary>
        ''' 검인정마스터 1건 저장 (UPSERT)
        ''' 키: 학년, 학기, 교과코드, 출판사, 연도 (연도 포함 — 연도별로 동일 학년/학기/교과의 출판사 목록이 다를 수 있음)
        ''' </summary>
        Public Shared Sub Save검인정마스터(학년 As Integer, 학기 As String, 교과코드 As String, 출판사 As String, 연도 As String, Optional 표시순서 As Integer = 0, Optional 홈페이지 As String = "", Optional 메모 As String = "")
            ' The conflict key includes 출판사 and 연도, so a subject can list several publishers per
            ' year. Re-saving one updates only its order, homepage and memo.
            Using conn = GetConnection()
                Dim sql = "INSERT INTO 검인정마스터 (학년, 학기, 교과코드, 출판사, 연도, 표시순서, 홈페이지, 메모, 수정일) " & _
                "VALUES (@학년, @학기, @교과코드, @출판사, @연도, @표시순서, @홈페이지, @메모, datetime('now','localtime')) " & _
                "ON CONFLICT(학년, 학기, 교과코드, 출판사, 연도) DO UPDATE SET 표시순서=excluded.표시순서, 홈페이지=excluded.홈페이지, 메모=excluded.메모, 수정일=excluded.수정일"
                Using cmd As New SQLiteCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                    cmd.Parameters.AddWithValue("@출판사", 출판사)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    cmd.Parameters.AddWithValue("@표시순서", 표시순서)
                    cmd.Parameters.AddWithValue("@홈페이지", 홈페이지)
                    cmd.Parameters.AddWithValue("@메모", 메모)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' 특정 학년/학기/연도의 검인정마스터 전체 조회
        ''' 반환: Dictionary(교과코드 → 출판사 리스트) — 표시순서/출판사 순 정렬
        ''' </summary>
        Public Shared Function GetAll검인정마스터(학년 As Integer, 학기 As String, 연도 As String) As Dictionary(Of String, List(Of String))
            Dim result As New Dictionary(Of String, List(Of String))
            Using conn = GetConnection()
                ' Sorting by code, then 표시순서, then 출판사 makes each list come out in display order.
                ' Publishers with equal 표시순서, such as the default 0, fall back to name order.
                Using cmd As New SQLiteCommand("SELECT 교과코드, 출판사 FROM 검인정마스터 WHERE 학년=@학년 AND 학기=@학기 AND 연도=@연도 ORDER BY 교과코드, 표시순서, 출판사", conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Using reader = cmd.ExecuteReader()
                        While reader.Read()
                            Dim subjectCode As String = reader.GetString(0)
                            Dim publisher As String = reader.GetString(1)
                            ' A list is created the first time a code is seen. Codes with no rows
                            ' for the year are absent from the dictionary instead of mapping to an
                            ' empty list.
                            If Not result.ContainsKey(subjectCode) Then
                                result(subjectCode) = New List(Of String)
                            End If
                            result(subjectCode).Add(publisher)
                        End While
                    End Using
                End Using
            End Using
            Return result
        End Function

        ''' <summary>
        ''' 특정 학년/학기/교과/연도의 상세 정보 조회 (홈페이지/메모 등 포함)
        ''' </summary>
        Public Shared Function Get검인정마스터(학년 As Integer, 학기 As String, 교과코드 As String, 연도 As String) As DataTable
            Using conn = GetConnection()
                ' The returned table has one row per publisher of the subject. It is empty when
                ' the year has none, and no other year is consulted.
                Using cmd As New SQLiteCommand("SELECT 출판사, 표시순서, 홈페이지, 메모 FROM 검인정마스터 WHERE 학년=@학년 AND 학기=@학기 AND 교과코드=@교과코드 AND 연도=@연도 ORDER BY 표시순서, 출판사", conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Dim dt As New DataTable()
                    Using adapter As New SQLiteDataAdapter(cmd)
                        adapter.Fill(dt)
                    End Using
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>
        ''' 검인정마스터 1건 삭제
        ''' </summary>
        Public Shared Sub Delete검인정마스터(학년 As Integer, 학기 As String, 교과코드 As String, 출판사 As String, 연도 As String)
            Using conn = GetConnection()
                ' Only the named publisher's row is removed. The school's choice in 학교검인정선택 is
                ' stored separately and is left as it is.
                Using cmd As New SQLiteCommand("DELETE FROM 검인정마스터 WHERE 학년=@학년 AND 학기=@학기 AND 교과코드=@교과코드 AND 출판사=@출판사 AND 연도=@연도", conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                    cmd.Parameters.AddWithValue("@출판사", 출판사)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' 특정 연도의 검인정마스터 행 전체 삭제
        ''' </summary>
        Public Shared Sub Delete검인정마스터ByYear(연도 As String)
            Using conn = GetConnection()
                ' This clears the publisher master list for all grades, semesters and subjects of
                ' the given year.
                Using cmd As New SQLiteCommand("DELETE FROM 검인정마스터 WHERE 연도=@연도", conn)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' 해당 연도 검인정마스터 전체 행 수
        ''' </summary>
        Public Shared Function Get검인정마스터Count(연도 As String) As Integer
            Using conn = GetConnection()
                Using cmd As New SQLiteCommand("SELECT COUNT(*) FROM 검인정마스터 WHERE 연도=@연도", conn)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    ' COUNT(*) always returns one row, so the conversion sees 0, not Nothing, for
                    ' a year with no rows.
                    Return Convert.ToInt32(cmd.ExecuteScalar())
                End Using
            End Using
        End Function

        ''' <summary>특정 학기+연도 전담시간표 전체 조회 (전학년 전반)</summary>
        Public Shared Function Get전담시간표(학기 As String, 연도 As String) As DataTable
            Using conn = GetConnection()
                ' Ordering by grade, class, day and period lets callers walk the rows as one
                ' continuous grid per class.
                Dim sql = "SELECT * FROM 전담시간표 WHERE 학기=@학기 AND 연도=@연도 ORDER BY 학년, 반, 요일, 교시"
                Using cmd As New SQLiteCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Dim dt As New DataTable()
                    Using adapter As New SQLiteDataAdapter(cmd)
                        adapter.Fill(dt)
                    End Using
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>특정 학년-반 전담시간표 조회</summary>
        Public Shared Function Get전담시간표Class(학년 As Integer, 반 As Integer, 학기 As String, 연도 As String) As DataTable
            Using conn = GetConnection()
                ' Without the year and semester filters, cells from other terms would mix into the
                ' same class grid.
                Dim sql = "SELECT * FROM 전담시간표 WHERE 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도 ORDER BY 요일, 교시"
                Using cmd As New SQLiteCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@반", 반)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Dim dt As New DataTable()
                    Using adapter As New SQLiteDataAdapter(cmd)
                        adapter.Fill(dt)
                    End Using
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>전담시간표 셀 저장 (UPSERT)</summary>
        Public Shared Sub Save전담시간표Cell(학년 As Integer, 반 As Integer, 학기 As String, 요일 As String, 교시 As Integer,
                                             전담과목 As String, 전담교사 As String, 특별실 As String, 연도 As String)
            ' The conflict key is one cell: grade, class, semester, day, period and year. Saving a
            ' cell again overwrites its subject, teacher and room.
            Using conn = GetConnection()
                Dim sql = "INSERT INTO 전담시간표 (학년,반,학기,요일,교시,전담과목,전담교사,특별실,연도) " & _
                "VALUES (@학년,@반,@학기,@요일,@교시,@과목,@교사,@특별실,@연도) " & _
                "ON CONFLICT(학년,반,학기,요일,교시,연도) DO UPDATE SET 전담과목=@과목, 전담교사=@교사, 특별실=@특별실, 수정일=datetime('now','localtime')"
                Using cmd As New SQLiteCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@반", 반)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@요일", 요일)
                    cmd.Parameters.AddWithValue("@교시", 교시)
                    ' Nothing for subject, teacher or room is stored as "". Clearing a cell this
                    ' way keeps the row in the table.
                    cmd.Parameters.AddWithValue("@과목", If(전담과목, ""))
                    cmd.Parameters.AddWithValue("@교사", If(전담교사, ""))
                    cmd.Parameters.AddWithValue("@특별실", If(특별실, ""))
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

#End Region

    End Class
End Namespace
