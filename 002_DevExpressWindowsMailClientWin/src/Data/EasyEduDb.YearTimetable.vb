' Stores and reads per-class yearly timetables, fixed periods and per-subject curricula in SQLite,
' keyed by 학년, 반 or 교과코드, 학기 and 연도. The row-based tables (연간시간표, 교육과정, 고정시간) are saved by
' deleting the whole key inside a transaction and then inserting one row per DataTable row, so a
' save replaces the set instead of merging into it. The "2" tables keep one JSON text per key and
' are saved with an upsert. Get교육과정2ByRelatedArea parses that JSON and uses 자료줄인가 to decide which
' rows count as data when numbering and searching. Getters return an empty DataTable or "" when
' nothing matches.
Imports System.Data.SQLite
Imports System.Text.Json

Namespace Data
    Partial Public Class EasyEduDb
        ''' <summary>
        ''' Replaces the whole timetable for one class, semester and year with the rows of dt; each
        ''' row must supply 주차, 요일, 교시 and 과목명.
        ''' </summary>
        Public Shared Sub Save연간시간표(학년 As Integer, 반 As Integer, 학기 As String, 연도 As String, dt As DataTable)
            Using cn = GetConnection()
                ' The delete and all inserts share this transaction; if any insert throws, Commit
                ' is never reached and disposing the transaction rolls back, so the old timetable
                ' is kept.
                Using tx = cn.BeginTransaction()
                    ' Clears every existing row for the key first, so rows left out of dt are
                    ' removed rather than kept.
                    Using cmd = New SQLiteCommand("DELETE FROM 연간시간표 WHERE 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도", cn)
                        cmd.Parameters.AddWithValue("@학년", 학년)
                        cmd.Parameters.AddWithValue("@반", 반)
                        cmd.Parameters.AddWithValue("@학기", 학기)
                        cmd.Parameters.AddWithValue("@연도", 연도)
                        cmd.ExecuteNonQuery()
                    End Using
                    ' An empty dt is allowed and leaves the key with no rows once committed.
                    For Each row As DataRow In dt.Rows
                        Using cmd = New SQLiteCommand("INSERT INTO 연간시간표 (학년,반,학기,주차,요일,교시,과목명,연도) VALUES (@학년,@반,@학기,@주차,@요일,@교시,@과목명,@연도)", cn)
                            cmd.Parameters.AddWithValue("@학년", 학년)
                            cmd.Parameters.AddWithValue("@반", 반)
                            cmd.Parameters.AddWithValue("@학기", 학기)
                            ' Convert.ToInt32 throws on DBNull or non-numeric text, which aborts
                            ' the whole save through the rollback above.
                            cmd.Parameters.AddWithValue("@주차", Convert.ToInt32(row("주차")))
                            cmd.Parameters.AddWithValue("@요일", row("요일").ToString())
                            cmd.Parameters.AddWithValue("@교시", Convert.ToInt32(row("교시")))
                            cmd.Parameters.AddWithValue("@과목명", row("과목명").ToString())
                            cmd.Parameters.AddWithValue("@연도", 연도)
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    ' Nothing is saved until this point.
                    tx.Commit()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Returns every column of the stored rows for the key, or an empty table with the query's
        ''' columns when none exist.
        ''' </summary>
        Public Shared Function Get연간시간표(학년 As Integer, 반 As Integer, 학기 As String, 연도 As String) As DataTable
            Using cn = GetConnection()
                ' 요일 is stored as text by the save method, so rows within a week are ordered by
                ' that text value, not by calendar order.
                Using cmd = New SQLiteCommand("SELECT * FROM 연간시간표 WHERE 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도 ORDER BY 주차, 요일, 교시", cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@반", 반)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Dim dt As New DataTable()
                    Using da = New SQLiteDataAdapter(cmd) : da.Fill(dt) : End Using
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Replaces all curriculum rows for one grade, semester, subject code and year with the
        ''' rows of dt, using the same delete-then-insert transaction as Save연간시간표.
        ''' </summary>
        Public Shared Sub Save교육과정(학년 As Integer, 학기 As String, 교과코드 As String, 교과명 As String, 연도 As String, dt As DataTable)
            Using cn = GetConnection()
                Using tx = cn.BeginTransaction()
                    ' The key has no 반, so the curriculum is shared by every class in the grade.
                    Using cmd = New SQLiteCommand("DELETE FROM 교육과정 WHERE 학년=@학년 AND 학기=@학기 AND 교과코드=@교과코드 AND 연도=@연도", cn)
                        cmd.Parameters.AddWithValue("@학년", 학년)
                        cmd.Parameters.AddWithValue("@학기", 학기)
                        cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                        cmd.Parameters.AddWithValue("@연도", 연도)
                        cmd.ExecuteNonQuery()
                    End Using
                    ' Dynamic column insert
                    Dim colNames = {"순번", "단원명", "차시", "학습주제", "쪽수", "교과서활용", "실험실습활용", "평가활용", "핵심역량", "준비물", "관련영역1", "관련영역2", "관련영역3", "관련영역전체", "시수", "교사명", "활동내용", "활동유형", "사이트1", "사이트2", "사이트3", "비고"}
                    ' The column list and parameter list are both built from colNames, so adding a
                    ' name there adds it to the INSERT and to the bound parameters together; the
                    ' statement ends up with 27 columns (4 fixed, 22 from colNames, then 연도).
                    Dim insertCols = "학년,학기,교과코드,교과명," & String.Join(",", colNames) & ",연도"
                    Dim paramStr = "@학년,@학기,@교과코드,@교과명,"
                    Dim paramCols = String.Join(",", colNames.Select(Function(c) "@" & c))
                    ' The SQL text is built once and reused for every row; only the parameter
                    ' values change per row.
                    Dim sql = $"INSERT INTO 교육과정 ({insertCols}) VALUES ({paramStr}{paramCols},@연도)"
                    For Each row As DataRow In dt.Rows
                        Using cmd = New SQLiteCommand(sql, cn)
                            cmd.Parameters.AddWithValue("@학년", 학년)
                            cmd.Parameters.AddWithValue("@학기", 학기)
                            cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                            cmd.Parameters.AddWithValue("@교과명", 교과명)
                            For Each col In colNames
                                ' Columns that dt lacks are stored as ""; a DBNull cell also
                                ' becomes "" through ToString, so every colNames column is written
                                ' as text.
                                cmd.Parameters.AddWithValue("@" & col, If(dt.Columns.Contains(col), row(col).ToString(), ""))
                            Next
                            cmd.Parameters.AddWithValue("@연도", 연도)
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    tx.Commit()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Returns the stored curriculum rows for one subject key ordered by 순번, or an empty table
        ''' when the key has no rows.
        ''' </summary>
        Public Shared Function Get교육과정(학년 As Integer, 학기 As String, 교과코드 As String, 연도 As String) As DataTable
            Using cn = GetConnection()
                Using cmd = New SQLiteCommand("SELECT * FROM 교육과정 WHERE 학년=@학년 AND 학기=@학기 AND 교과코드=@교과코드 AND 연도=@연도 ORDER BY 순번", cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Dim dt As New DataTable()
                    Using da = New SQLiteDataAdapter(cmd) : da.Fill(dt) : End Using
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Searches every subject and semester of a grade and year for rows whose 관련영역1, 2 or 3
        ''' contains keyword.
        ''' </summary>
        Public Shared Function Get교육과정ByRelatedArea(학년 As Integer, 연도 As String, keyword As String) As DataTable
            Using cn = GetConnection()
                ' COALESCE turns NULL areas into '' so that a NULL column simply fails to match
                ' instead of making the whole OR test unknown.
                Using cmd = New SQLiteCommand("SELECT 교과코드, 교과명, 학기, 순번, 단원명, 차시, 학습주제, 관련영역1, 관련영역2, 관련영역3 FROM 교육과정 WHERE 학년=@학년 AND 연도=@연도 AND (COALESCE(관련영역1,'') LIKE @kw OR COALESCE(관련영역2,'') LIKE @kw OR COALESCE(관련영역3,'') LIKE @kw) ORDER BY 학기, 교과코드, 순번", cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    ' The keyword is wrapped as a substring pattern, e.g. "abc" becomes "%abc%";
                    ' any % or _ inside keyword acts as a LIKE wildcard.
                    cmd.Parameters.AddWithValue("@kw", "%" & keyword & "%")
                    Dim dt As New DataTable()
                    Using da = New SQLiteDataAdapter(cmd) : da.Fill(dt) : End Using
                    Return dt
                End Using
            End Using
        End Function

        ' 자료줄 판정: 교육과정2 rows[] 중 실제 단원/차시/주제가 채워진 행만 데이터로 인정.
        ' 서식제목줄, 버튼줄, 빈줄 등은 제외.
        Private Shared Function 자료줄인가(arr As String()) As Boolean
            ' g reads a cell by index, trimmed, and yields "" for an index past the array end or a
            ' null cell, so rows shorter than 32 cells are still judged without errors.
            If arr Is Nothing Then Return False
            Dim g = Function(i As Integer) If(i < arr.Length AndAlso arr(i) IsNot Nothing, arr(i).Trim(), "")
            ' 버튼 부호변경 / 주제+필요시 플레이스홀더 필터
            If g(1).Contains("버튼 부호변경") OrElse g(3).Contains("버튼 부호변경") Then Return False
            ' A row whose cell 22 contains "필요시" while cells 24 and 31 are blank is rejected, even
            ' if cells 1 to 3 hold text.
            If g(22).Contains("필요시") AndAlso g(24).Trim() = "" AndAlso g(31).Trim() = "" Then Return False
            ' 단원계열 + 차시계열 + 주제계열 중 하나라도 채워져 있으면 자료줄
            Dim cols = New Integer() {1, 2, 3, 24, 27, 31}
            For Each ci In cols
                If Not String.IsNullOrWhiteSpace(g(ci)) Then Return True
            Next
            Return False
        End Function

        ' 관련영역 태그 검색 — 교육과정2(JSON) 버전.
        Public Shared Function Get교육과정2ByRelatedArea(학년 As Integer, 연도 As String, keyword As String) As DataTable
            ' The result schema is built up front so callers always get these seven columns, even
            ' when nothing matches or an error occurs.
            Dim dt As New DataTable()
            dt.Columns.Add("교과코드", GetType(String))
            dt.Columns.Add("교과명", GetType(String))
            dt.Columns.Add("학기", GetType(String))
            dt.Columns.Add("단원명", GetType(String))
            dt.Columns.Add("차시", GetType(String))
            dt.Columns.Add("학습주제", GetType(String))
            dt.Columns.Add("순번", GetType(Integer))
            ' In VB a Nothing keyword also equals "", so a null keyword returns the empty table
            ' too.
            If keyword = "" Then Return dt
            ' Subject codes in this set use the short cell layout (unit 1, 차시 4, topic 3, search
            ' from 10); all other codes use 24, 27, 31 and 41.
            Dim 도덕정보 As New HashSet(Of String)({"자", "동", "진", "봉", "창", "안", "환", "독", "인", "정", "보", "한", "외", "문", "입"})
            Try
                Using cn = GetConnection()
                    Using cmd = New SQLiteCommand("SELECT 교과코드, 교과명, 학기, 데이터 FROM 교육과정2 WHERE 학년=@학년 AND 연도=@연도", cn)
                        cmd.Parameters.AddWithValue("@학년", 학년)
                        cmd.Parameters.AddWithValue("@연도", 연도)
                        Using rdr = cmd.ExecuteReader()
                            While rdr.Read()
                                Dim code = Convert.ToString(rdr("교과코드")).Trim()
                                Dim subj = Convert.ToString(rdr("교과명")).Trim()
                                Dim sem = Convert.ToString(rdr("학기")).Trim()
                                Dim data = Convert.ToString(rdr("데이터"))
                                ' A cheap ordinal substring test on the raw JSON text skips
                                ' subjects whose document cannot contain the keyword before any
                                ' parsing is done.
                                If data = "" OrElse data.IndexOf(keyword, StringComparison.Ordinal) < 0 Then Continue While
                                Dim 도정 = 도덕정보.Contains(code)
                                Dim unitCol = If(도정, 1, 24)
                                Dim chasiCol = If(도정, 4, 27)
                                Dim subjCol = If(도정, 3, 31)
                                Dim searchCol = If(도정, 10, 41)
                                Try
                                    ' Parse errors, or a non-string cell where GetString throws,
                                    ' are caught below and only skip the remaining rows of this
                                    ' subject; rows already added from it stay in the result.
                                    Using doc = JsonDocument.Parse(data)
                                        Dim rows As JsonElement = Nothing
                                        ' A document without a "rows" property is skipped; 순번
                                        ' restarts at 0 for each subject.
                                        If Not doc.RootElement.TryGetProperty("rows", rows) Then Continue While
                                        Dim 순번 = 0
                                        For Each rEl In rows.EnumerateArray()
                                            Dim cellsEl As JsonElement = Nothing
                                            If Not rEl.TryGetProperty("cells", cellsEl) OrElse cellsEl.ValueKind <> JsonValueKind.Array Then Continue For
                                            ' Null cells become "", so later IndexOf calls on arr
                                            ' never see Nothing.
                                            Dim arr = cellsEl.EnumerateArray().Select(Function(x) If(x.GetString(), "")).ToArray()
                                            ' 자료줄만 순번 채번 — 서식제목줄/버튼줄/빈줄은 제외
                                            If Not 자료줄인가(arr) Then Continue For
                                            순번 += 1
                                            ' 순번 is counted over data rows only, before the
                                            ' keyword test, so a hit's number is its position
                                            ' among all data rows: with data rows A, B, C and only
                                            ' C matching, C gets 3.
                                            Dim 구서식 = Environment.GetEnvironmentVariable("EASYEDU_HAKDUP_OLD") = "1"
                                            Dim hit = False
                                            ' Three consecutive cells are searched, e.g. 41, 42
                                            ' and 43 for the long layout or 10 to 12 for the short
                                            ' one; cells past the array end are skipped.
                                            For ci = searchCol To searchCol + 2
                                                If ci < arr.Length AndAlso arr(ci).IndexOf(keyword, StringComparison.Ordinal) >= 0 Then hit = True : Exit For
                                            Next
                                            If Not hit Then Continue For
                                            Dim 순번표시 = 순번
                                            ' When EASYEDU_HAKDUP_OLD is "1", the displayed number
                                            ' comes from the row's numeric "seq" property instead,
                                            ' and is 0 when that property is missing or not a
                                            ' number.
                                            If 구서식 Then
                                                순번표시 = 0
                                                Dim sEl As JsonElement = Nothing
                                                If rEl.TryGetProperty("seq", sEl) AndAlso sEl.ValueKind = JsonValueKind.Number Then
                                                    순번표시 = sEl.GetInt32()
                                                End If
                                            End If
                                            Dim row As DataRow = dt.NewRow()
                                            row("교과코드") = code
                                            ' A blank 교과명 falls back to the subject code so the
                                            ' name column is never empty for a hit.
                                            row("교과명") = If(subj <> "", subj, code)
                                            row("학기") = sem
                                            row("단원명") = If(unitCol < arr.Length, arr(unitCol), "")
                                            row("차시") = If(chasiCol < arr.Length, arr(chasiCol), "")
                                            row("학습주제") = If(subjCol < arr.Length, arr(subjCol), "")
                                            row("순번") = 순번표시
                                            dt.Rows.Add(row)
                                        Next
                                    End Using
                                Catch
                                End Try
                            End While
                        End Using
                    End Using
                End Using
            Catch
            End Try
            ' Any connection or query failure is caught by the outer Catch, so the caller gets
            ' whatever rows were collected, possibly none.
            Return dt
        End Function

        ' ==================== 고정시간 ====================
        Public Shared Sub Save고정시간(학년 As Integer, 반 As Integer, 학기 As String, 연도 As String, items As DataTable)
            ' Replaces all fixed periods for one class, semester and year with the rows of items,
            ' in one transaction that rolls back on any failing insert.
            Using cn = GetConnection()
                Using tx = cn.BeginTransaction()
                    Using cmd = New SQLiteCommand("DELETE FROM 고정시간 WHERE 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도", cn)
                        cmd.Parameters.AddWithValue("@학년", 학년)
                        cmd.Parameters.AddWithValue("@반", 반)
                        cmd.Parameters.AddWithValue("@학기", 학기)
                        cmd.Parameters.AddWithValue("@연도", 연도)
                        cmd.ExecuteNonQuery()
                    End Using
                    Dim sql = "INSERT INTO 고정시간 (학년,반,학기,요일,교시,과목코드,연도) VALUES (@학년,@반,@학기,@요일,@교시,@과목코드,@연도)"
                    For Each row As DataRow In items.Rows
                        Using cmd = New SQLiteCommand(sql, cn)
                            cmd.Parameters.AddWithValue("@학년", 학년)
                            cmd.Parameters.AddWithValue("@반", 반)
                            cmd.Parameters.AddWithValue("@학기", 학기)
                            cmd.Parameters.AddWithValue("@요일", row("요일").ToString())
                            ' A DBNull or non-numeric 교시 throws here and cancels the whole save.
                            cmd.Parameters.AddWithValue("@교시", Convert.ToInt32(row("교시")))
                            cmd.Parameters.AddWithValue("@과목코드", row("과목코드").ToString())
                            cmd.Parameters.AddWithValue("@연도", 연도)
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    tx.Commit()
                End Using
            End Using
        End Sub

        Public Shared Function Get고정시간(학년 As Integer, 반 As Integer, 학기 As String, 연도 As String) As DataTable
            Using cn = GetConnection()
                ' Returns the stored fixed periods for the key ordered by the text of 요일, then 교시,
                ' or an empty table when there are none.
                Using cmd = New SQLiteCommand("SELECT * FROM 고정시간 WHERE 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도 ORDER BY 요일, 교시", cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@반", 반)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Dim dt As New DataTable()
                    Using da = New SQLiteDataAdapter(cmd) : da.Fill(dt) : End Using
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Removes every fixed period for the key without a transaction; a key with no rows is not
        ''' an error.
        ''' </summary>
        Public Shared Sub Delete고정시간(학년 As Integer, 반 As Integer, 학기 As String, 연도 As String)
            Using cn = GetConnection()
                Using cmd = New SQLiteCommand("DELETE FROM 고정시간 WHERE 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도", cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@반", 반)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Removes only rows matching all seven values and returns how many were deleted, 0 when no
        ''' entry matched; duplicates of the same entry are all removed.
        ''' </summary>
        Public Shared Function Delete고정시간ByEntry(학년 As Integer, 반 As Integer, 학기 As String, 연도 As String, 요일 As String, 교시 As Integer, 과목코드 As String) As Integer
            Using cn = GetConnection()
                Using cmd = New SQLiteCommand("DELETE FROM 고정시간 WHERE 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도 AND 요일=@요일 AND 교시=@교시 AND 과목코드=@과목코드", cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@반", 반)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    cmd.Parameters.AddWithValue("@요일", 요일)
                    cmd.Parameters.AddWithValue("@교시", 교시)
                    cmd.Parameters.AddWithValue("@과목코드", 과목코드)
                    Return cmd.ExecuteNonQuery()
                End Using
            End Using
        End Function

        ' ===== 연간시간표2 (JSON 기반) =====
        Public Shared Sub Save연간시간표2(학년 As Integer, 반 As Integer, 학기 As String, 연도 As String, 교사명 As String, jsonData As String)
            Using cn = GetConnection()
                ' Upserts the single JSON row for a class, semester and year; ON CONFLICT needs a
                ' unique constraint on exactly those four columns, and on conflict 교사명, 데이터 and
                ' 수정일 are overwritten.
                Using cmd = New SQLiteCommand("INSERT INTO 연간시간표2 (학년,반,학기,연도,교사명,데이터,수정일) VALUES (@학년,@반,@학기,@연도,@교사명,@데이터,datetime('now','localtime')) ON CONFLICT(학년,반,학기,연도) DO UPDATE SET 교사명=@교사명, 데이터=@데이터, 수정일=datetime('now','localtime')", cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@반", 반)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    ' Null 교사명 or JSON is stored as "" so the columns never receive NULL from this
                    ' method.
                    cmd.Parameters.AddWithValue("@교사명", If(교사명 Is Nothing, "", 교사명))
                    cmd.Parameters.AddWithValue("@데이터", If(jsonData Is Nothing, "", jsonData))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Changes only the JSON and 수정일 of an existing row and keeps 교사명; when no row exists for
        ''' the key nothing is inserted and no error occurs.
        ''' </summary>
        Public Shared Sub Update연간시간표2데이터(학년 As Integer, 반 As Integer, 학기 As String, 연도 As String, jsonData As String)
            Using cn = GetConnection()
                Using cmd = New SQLiteCommand("UPDATE 연간시간표2 SET 데이터=@데이터, 수정일=datetime('now','localtime') WHERE 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도", cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@반", 반)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    cmd.Parameters.AddWithValue("@데이터", If(jsonData Is Nothing, "", jsonData))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Deletes one semester's JSON row for the class and year.
        ''' </summary>
        Public Shared Sub Delete연간시간표2(학년 As Integer, 반 As Integer, 학기 As String, 연도 As String)
            Using cn = GetConnection()
                Using cmd = New SQLiteCommand("DELETE FROM 연간시간표2 WHERE 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도", cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@반", 반)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Unlike the overload above, this one has no 학기 filter and deletes the class's rows for
        ''' every semester of the year.
        ''' </summary>
        Public Shared Sub Delete연간시간표2(학년 As Integer, 반 As Integer, 연도 As String)
            Using cn = GetConnection()
                Using cmd = New SQLiteCommand("DELETE FROM 연간시간표2 WHERE 학년=@학년 AND 반=@반 AND 연도=@연도", cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@반", 반)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Returns the JSON text for the key, or "" when there is no row.
        ''' </summary>
        Public Shared Function Get연간시간표2(학년 As Integer, 반 As Integer, 학기 As String, 연도 As String) As String
            Using cn = GetConnection()
                Using cmd = New SQLiteCommand("SELECT 데이터 FROM 연간시간표2 WHERE 학년=@학년 AND 반=@반 AND 학기=@학기 AND 연도=@연도", cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@반", 반)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Dim result = cmd.ExecuteScalar()
                    ' ExecuteScalar gives Nothing when no row is found, and a NULL column gives
                    ' DBNull whose ToString is "", so both cases return "".
                    Return If(result IsNot Nothing, result.ToString(), "")
                End Using
            End Using
        End Function

        Public Shared Function Get연간시간표2ForGrade(학년 As Integer, 학기 As String, 연도 As String) As String
            ' 학년 단위로 연간시간표2 데이터를 가져온다 (첫 번째 결과 반환)
            Using cn = GetConnection()
                ' When several classes of the grade have data, the row with the lowest 반 is
                ' chosen.
                Using cmd = New SQLiteCommand("SELECT 데이터 FROM 연간시간표2 WHERE 학년=@학년 AND 학기=@학기 AND 연도=@연도 ORDER BY 반 LIMIT 1", cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Dim result = cmd.ExecuteScalar()
                    Return If(result IsNot Nothing, result.ToString(), "")
                End Using
            End Using
        End Function

        ' ===== 교육과정2 (교과별 JSON 기반) =====
        Public Shared Sub Save교육과정2(학년 As Integer, 학기 As String, 교과코드 As String, 교과명 As String, 연도 As String, jsonData As String)
            ' 매트릭스(총괄표) 파생 데이터는 캐시 무효화로 즉시 반영
            Try : Modules.CurriculumSeedBuilder.InvalidateCurri2Cache() : Catch : End Try
            ' 관련영역 태그 검색 캐시도 무효화
            Try : RelatedAreaService.InvalidateChasiCache() : Catch : End Try
            ' The two caches are invalidated before the write, and each call has its own empty
            ' Catch, so a failing invalidation never stops the save.
            Using cn = GetConnection()
                ' Upserts one JSON row per grade, semester, subject code and year; ON CONFLICT
                ' needs a unique constraint on those four columns and replaces 교과명, 데이터 and 수정일.
                Dim sql = "INSERT INTO 교육과정2 (학년, 학기, 교과코드, 교과명, 연도, 데이터, 수정일) VALUES (@학년, @학기, @교과코드, @교과명, @연도, @데이터, datetime('now','localtime')) ON CONFLICT(학년, 학기, 교과코드, 연도) DO UPDATE SET 교과명=@교과명, 데이터=@데이터, 수정일=datetime('now','localtime')"
                Using cmd = New SQLiteCommand(sql, cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                    cmd.Parameters.AddWithValue("@교과명", 교과명)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    ' Unlike Save연간시간표2, the JSON is bound as given, with no substitution for
                    ' Nothing.
                    cmd.Parameters.AddWithValue("@데이터", jsonData)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Returns one subject's JSON, or "" when the key has no row or its 데이터 is NULL.
        ''' </summary>
        Public Shared Function Get교육과정2(학년 As Integer, 학기 As String, 교과코드 As String, 연도 As String) As String
            Using cn = GetConnection()
                Using cmd = New SQLiteCommand("SELECT 데이터 FROM 교육과정2 WHERE 학년=@학년 AND 학기=@학기 AND 교과코드=@교과코드 AND 연도=@연도", cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@교과코드", 교과코드)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Dim result = cmd.ExecuteScalar()
                    Return If(result IsNot Nothing, result.ToString(), "")
                End Using
            End Using
        End Function

        Public Shared Function GetAll교육과정2목록(학년 As Integer, 학기 As String, 연도 As String) As DataTable
            Dim dt As New DataTable()
            Using cn = GetConnection()
                ' Only rows whose 데이터 is longer than 100 characters are listed; empty or NULL data
                ' is left out because LENGTH of NULL is NULL.
                Using cmd = New SQLiteCommand("SELECT 교과코드, 교과명, 데이터 FROM 교육과정2 WHERE 학년=@학년 AND 학기=@학기 AND 연도=@연도 AND LENGTH(데이터) > 100 ORDER BY 교과코드", cn)
                    cmd.Parameters.AddWithValue("@학년", 학년)
                    cmd.Parameters.AddWithValue("@학기", 학기)
                    cmd.Parameters.AddWithValue("@연도", 연도)
                    Using da = New SQLiteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                End Using
            End Using
            Return dt
        End Function

        ' ── 교육과정 행 ID 목록 → {id,학년,학기,교과코드,교과명,순번} ─────────
        ' 빈/0 ID 제외, 존재하는 행만 반환.
        Public Shared Function Get교육과정InfoByIds(ids As IEnumerable(Of Integer)) As DataTable
            ' Returns the selected columns for each id that exists, in no guaranteed order; ids
            ' with no row are simply absent.
            Dim dt As New DataTable()
            Dim idList As New List(Of Integer)
            If ids IsNot Nothing Then
                For Each v In ids
                    ' Ids of zero or below and repeated ids are dropped, e.g. {3, 0, 3, 7} becomes
                    ' {3, 7}.
                    If v > 0 AndAlso Not idList.Contains(v) Then idList.Add(v)
                Next
            End If
            ' With nothing left the table is returned without running a query, so it has no
            ' columns at all.
            If idList.Count = 0 Then Return dt
            ' The IN list is joined straight from the integers, so the statement only ever holds
            ' digits, minus signs never occurring since only positive ids remain.
            Dim inList = String.Join(",", idList)
            Using cn = GetConnection()
                Using cmd = New SQLiteCommand("SELECT id, 학년, 학기, 교과코드, 교과명, 순번 FROM 교육과정 WHERE id IN (" & inList & ")", cn)
                    Using da = New SQLiteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                End Using
            End Using
            Return dt
        End Function

    End Class
End Namespace
