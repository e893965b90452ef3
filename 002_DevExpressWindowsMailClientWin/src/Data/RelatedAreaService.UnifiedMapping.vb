' Reads and writes the three related-area slots (관련영역1–3) on rows of the 교육과정, 학년행사 and 교과고정시간
' SQLite tables, choosing the table from a source tag where "기" and "교육과정" both mean 교육과정. Only
' 교육과정 also stores 관련영역전체, the three slots joined with commas. The batch methods open one
' connection, run every item inside one transaction and commit once at the end, reporting failures
' through LastError. The rest of the file supports topic matching: DictTopicKey normalizes topic
' text, GetDictTopicRank fetches and caches per-area topic ranks from EduApiClient, and
' DespaceWithMap, BuildGuardVocab and HasStandaloneHit decide whether an area keyword appears on
' its own in Hangul text.
Imports System.Data.SQLite
Imports System.Text
Imports System.Text.RegularExpressions
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Data

    Partial Module RelatedAreaService

        ' 영역명 앞의 장식 부호 (StripBuho 참조)

        ' 사전 주제 순위 캐시 (key = "grade|키")

        ' ── 통합 매핑 업데이트 ──
        ' 교육과정/학년행사/교과고정시간 3개 테이블 전부 포함
        Public Function UpdateMappingUnified(
    ByVal 출처 As String,
    ByVal id As Integer,
    ByVal 관1 As String, ByVal 관2 As String, ByVal 관3 As String) As Boolean
            ' Ids of zero or below are rejected before any connection is opened.
            If id <= 0 Then Return False
            ' Null slot arguments are stored as empty strings rather than NULL.
            Dim r1 = If(관1, ""), r2 = If(관2, ""), r3 = If(관3, "")
            Dim tbl = "", hasAll = False
            ' An unknown source tag returns False without touching the database; hasAll marks the
            ' one table that also has the 관련영역전체 column.
            Select Case 출처
                Case "기", "교육과정" : tbl = "교육과정" : hasAll = True
                Case "학년행사" : tbl = "학년행사" : hasAll = False
                Case "고정" : tbl = "교과고정시간" : hasAll = False
                Case Else : Return False
            End Select
            Try
                Using conn = EasyEduDb.GetConnection()
                    Dim sql As String
                    If hasAll Then
                        ' The table name is concatenated into the SQL, but tbl can only hold one
                        ' of the three literals assigned in the Select above.
                        sql = "UPDATE " & tbl & " SET 관련영역1=@r1, 관련영역2=@r2, 관련영역3=@r3, " &
                              "관련영역전체=@all, 수정일=datetime('now','localtime') WHERE id=@id"
                    Else
                        sql = "UPDATE " & tbl & " SET 관련영역1=@r1, 관련영역2=@r2, 관련영역3=@r3, " &
                              "수정일=datetime('now','localtime') WHERE id=@id"
                    End If
                    Using cmd As New SQLiteCommand(sql, conn)
                        cmd.Parameters.AddWithValue("@r1", r1)
                        cmd.Parameters.AddWithValue("@r2", r2)
                        cmd.Parameters.AddWithValue("@r3", r3)
                        ' Empty slots are joined as they are, so ("A","","") is stored as "A,,".
                        If hasAll Then cmd.Parameters.AddWithValue("@all", r1 & "," & r2 & "," & r3)
                        cmd.Parameters.AddWithValue("@id", id)
                        ' Returns False when no row has that id, because ExecuteNonQuery then
                        ' reports 0 rows.
                        Return cmd.ExecuteNonQuery() > 0
                    End Using
                End Using
            Catch
                ' Any exception becomes False; unlike the batch methods, this path leaves
                ' LastError unchanged.
                Return False
            End Try
        End Function

        ' ── 배치 매핑 업데이트 (단일 트랜잭션) ──
        ' items: (출처, id, 관1, 관2, 관3) — 알 수 없는 출처는 건너뜀.
        ' 반환: 실제로 변경된 행 수 합계.
        Public Function UpdateMappingsUnified(ByVal items As List(Of Tuple(Of String, Integer, String, String, String))) As Integer
            If items Is Nothing OrElse items.Count = 0 Then Return 0
            ' The 차시 cache is invalidated before any write runs, even if every item is later
            ' skipped or the transaction fails.
            InvalidateChasiCache()
            Dim affected As Integer = 0
            Try
                Using conn = EasyEduDb.GetConnection()
                    ' All items share this transaction; if an exception occurs before Commit,
                    ' disposing the uncommitted transaction rolls back every update from this
                    ' call.
                    Using tx = conn.BeginTransaction()
                        Dim sqlEdu As String = "UPDATE 교육과정 SET 관련영역1=@r1, 관련영역2=@r2, 관련영역3=@r3, " &
                                               "관련영역전체=@all, 수정일=datetime('now','localtime') WHERE id=@id"
                        Dim sqlHak As String = "UPDATE 학년행사 SET 관련영역1=@r1, 관련영역2=@r2, 관련영역3=@r3, " &
                                               "수정일=datetime('now','localtime') WHERE id=@id"
                        Dim sqlFix As String = "UPDATE 교과고정시간 SET 관련영역1=@r1, 관련영역2=@r2, 관련영역3=@r3, " &
                                               "수정일=datetime('now','localtime') WHERE id=@id"

                        ' Each of the three statements is built once and reused for every item by
                        ' reassigning its parameter values.
                        Using cmdEdu = New SQLiteCommand(sqlEdu, conn, tx),
                              cmdHak = New SQLiteCommand(sqlHak, conn, tx),
                              cmdFix = New SQLiteCommand(sqlFix, conn, tx)

                            ' Parameter objects are kept in locals so the loop only needs to set
                            ' .Value instead of rebuilding parameters.
                            Dim pEduR1 = cmdEdu.Parameters.Add("@r1", DbType.String)
                            Dim pEduR2 = cmdEdu.Parameters.Add("@r2", DbType.String)
                            Dim pEduR3 = cmdEdu.Parameters.Add("@r3", DbType.String)
                            Dim pEduAll = cmdEdu.Parameters.Add("@all", DbType.String)
                            Dim pEduId = cmdEdu.Parameters.Add("@id", DbType.Int32)

                            Dim pHakR1 = cmdHak.Parameters.Add("@r1", DbType.String)
                            Dim pHakR2 = cmdHak.Parameters.Add("@r2", DbType.String)
                            Dim pHakR3 = cmdHak.Parameters.Add("@r3", DbType.String)
                            Dim pHakId = cmdHak.Parameters.Add("@id", DbType.Int32)

                            Dim pFixR1 = cmdFix.Parameters.Add("@r1", DbType.String)
                            Dim pFixR2 = cmdFix.Parameters.Add("@r2", DbType.String)
                            Dim pFixR3 = cmdFix.Parameters.Add("@r3", DbType.String)
                            Dim pFixId = cmdFix.Parameters.Add("@id", DbType.Int32)

                            For Each it In items
                                ' Items with ids of zero or below are skipped here; items with an
                                ' unknown source fall through the Select, which has no Case Else.
                                If it.Item2 <= 0 Then Continue For
                                Dim r1 = If(it.Item3, "")
                                Dim r2 = If(it.Item4, "")
                                Dim r3 = If(it.Item5, "")
                                Select Case it.Item1
                                    Case "기", "교육과정"
                                        pEduR1.Value = r1 : pEduR2.Value = r2 : pEduR3.Value = r3
                                        pEduAll.Value = r1 & "," & r2 & "," & r3
                                        pEduId.Value = it.Item2
                                        ' Each update adds the rows it actually changed, so an id
                                        ' with no matching row adds 0 to the total.
                                        affected += cmdEdu.ExecuteNonQuery()
                                    Case "학년행사"
                                        pHakR1.Value = r1 : pHakR2.Value = r2 : pHakR3.Value = r3
                                        pHakId.Value = it.Item2
                                        affected += cmdHak.ExecuteNonQuery()
                                    Case "고정"
                                        pFixR1.Value = r1 : pFixR2.Value = r2 : pFixR3.Value = r3
                                        pFixId.Value = it.Item2
                                        affected += cmdFix.ExecuteNonQuery()
                                End Select
                            Next
                        End Using
                        ' Commit is reached only after every item has run without an exception.
                        tx.Commit()
                    End Using
                End Using
            Catch ex As Exception
                LastError = ex.Message
                ' The count is reset to 0 because nothing was committed when an exception occurs.
                affected = 0
            End Try
            Return affected
        End Function

        ' ── 행 일괄 영역 추가 (단일 트랜잭션 batch UPDATE) ──
        ' items: (출처, id) — 각 행은 빈 영역 슬롯 1개에 영역명 삽입. 슬롯이 없으면 건너뜀.
        ' 트랜잭션 1건 안에서 모든 행 처리.
        Public Sub ApplyAreaToRowsUnified(ByVal items As List(Of Tuple(Of String, Integer)), ByVal 영역명 As String)
            If items Is Nothing OrElse items.Count = 0 Then Return
            ' A null or empty area name is never written into a slot.
            If String.IsNullOrEmpty(영역명) Then Return
            Try
                Using conn = EasyEduDb.GetConnection()
                    Using tx = conn.BeginTransaction()
                        For Each it In items
                            Dim src = it.Item1, id = it.Item2
                            ' Invalid ids and unknown sources are skipped individually, so they do
                            ' not abort the rest of the batch.
                            If id <= 0 Then Continue For
                            ' 테이블/관련영역전체 유무
                            Dim tbl = "", hasAll = False
                            Select Case src
                                Case "기", "교육과정" : tbl = "교육과정" : hasAll = True
                                Case "학년행사" : tbl = "학년행사" : hasAll = False
                                Case "고정" : tbl = "교과고정시간" : hasAll = False
                                Case Else : Continue For
                            End Select

                            ' 현재 영역 조회
                            Dim r1 = "", r2 = "", r3 = ""
                            ' The current slots are read inside the same transaction, so a later
                            ' item with the same id sees the value written for an earlier item.
                            Using sel As New SQLiteCommand("SELECT 관련영역1, 관련영역2, 관련영역3 FROM " & tbl & " WHERE id=@id", conn, tx)
                                sel.Parameters.AddWithValue("@id", id)
                                Using rd As SQLiteDataReader = sel.ExecuteReader()
                                    ' When no row has this id, the item is skipped; Continue For
                                    ' still disposes the reader and command through their Using
                                    ' blocks.
                                    If Not rd.Read() Then Continue For
                                    r1 = If(rd.IsDBNull(0), "", rd.GetString(0))
                                    r2 = If(rd.IsDBNull(1), "", rd.GetString(1))
                                    r3 = If(rd.IsDBNull(2), "", rd.GetString(2))
                                End Using
                            End Using
                            ' 중복 방지
                            If r1 = 영역명 OrElse r2 = 영역명 OrElse r3 = 영역명 Then Continue For
                            ' 빈 슬롯에 삽입
                            If String.IsNullOrEmpty(r1) Then
                                r1 = 영역명
                            ElseIf String.IsNullOrEmpty(r2) Then
                                r2 = 영역명
                            ElseIf String.IsNullOrEmpty(r3) Then
                                r3 = 영역명
                            Else
                                ' A row whose three slots are all filled is left unchanged, and
                                ' this is not reported.
                                Continue For ' 3개 다 차있음
                            End If

                            Dim sql As String
                            If hasAll Then
                                sql = "UPDATE " & tbl & " SET 관련영역1=@r1, 관련영역2=@r2, 관련영역3=@r3, " &
                                      "관련영역전체=@all, 수정일=datetime('now','localtime') WHERE id=@id"
                            Else
                                sql = "UPDATE " & tbl & " SET 관련영역1=@r1, 관련영역2=@r2, 관련영역3=@r3, " &
                                      "수정일=datetime('now','localtime') WHERE id=@id"
                            End If
                            Using upd As New SQLiteCommand(sql, conn, tx)
                                upd.Parameters.AddWithValue("@r1", r1)
                                upd.Parameters.AddWithValue("@r2", r2)
                                upd.Parameters.AddWithValue("@r3", r3)
                                If hasAll Then upd.Parameters.AddWithValue("@all", r1 & "," & r2 & "," & r3)
                                upd.Parameters.AddWithValue("@id", id)
                                ' The affected count is discarded; this Sub gives callers no
                                ' per-row result.
                                upd.ExecuteNonQuery()
                            End Using
                        Next
                        tx.Commit()
                    End Using
                End Using
            Catch ex As Exception
                ' After a failure nothing is committed, and LastError is the only signal the
                ' caller gets.
                LastError = ex.Message
            End Try
        End Sub

        ' ── 행 단위 영역 제거 (단일 트랜잭션 batch UPDATE) ──
        ' items: (출처, id) — 각 행에서 해당 영역명 슬롯 비움.
        ' 반환: 변경된 행 수.
        Public Function RemoveAreaFromRowsUnified(ByVal items As List(Of Tuple(Of String, Integer)), ByVal 영역명 As String) As Integer
            Dim affected As Integer = 0
            If items Is Nothing OrElse items.Count = 0 Then Return 0
            ' An empty area name returns 0 at once; without this check, empty slots would match
            ' it.
            If String.IsNullOrEmpty(영역명) Then Return 0
            Try
                Using conn = EasyEduDb.GetConnection()
                    Using tx = conn.BeginTransaction()
                        For Each it In items
                            Dim src = it.Item1, id = it.Item2
                            If id <= 0 Then Continue For
                            Dim tbl = "", hasAll = False
                            Select Case src
                                Case "기", "교육과정" : tbl = "교육과정" : hasAll = True
                                Case "학년행사" : tbl = "학년행사" : hasAll = False
                                Case "고정" : tbl = "교과고정시간" : hasAll = False
                                Case Else : Continue For
                            End Select
                            ' 현재 영역 조회 — PK WHERE라 1행
                            Dim r1 = "", r2 = "", r3 = ""
                            Using selCmd As New SQLiteCommand("SELECT 관련영역1, 관련영역2, 관련영역3 FROM " & tbl & " WHERE id=@id", conn, tx)
                                selCmd.Parameters.AddWithValue("@id", id)
                                Using selRdr As SQLiteDataReader = selCmd.ExecuteReader()
                                    If Not selRdr.Read() Then Continue For
                                    r1 = If(selRdr.IsDBNull(0), "", selRdr.GetString(0))
                                    r2 = If(selRdr.IsDBNull(1), "", selRdr.GetString(1))
                                    r3 = If(selRdr.IsDBNull(2), "", selRdr.GetString(2))
                                End Using
                            End Using
                            ' 해당 영역 포함 여부
                            If r1 <> 영역명 AndAlso r2 <> 영역명 AndAlso r3 <> 영역명 Then Continue For

                            ' Every slot equal to the name is cleared and the remaining slots are
                            ' not shifted, e.g. ("A","B","A") minus "A" gives ("","B","") and
                            ' 관련영역전체 ",B,".
                            If r1 = 영역명 Then r1 = ""
                            If r2 = 영역명 Then r2 = ""
                            If r3 = 영역명 Then r3 = ""

                            Dim sql As String
                            If hasAll Then
                                sql = "UPDATE " & tbl & " SET 관련영역1=@r1, 관련영역2=@r2, 관련영역3=@r3, " &
                                      "관련영역전체=@all, 수정일=datetime('now','localtime') WHERE id=@id"
                            Else
                                sql = "UPDATE " & tbl & " SET 관련영역1=@r1, 관련영역2=@r2, 관련영역3=@r3, " &
                                      "수정일=datetime('now','localtime') WHERE id=@id"
                            End If
                            Using upd As New SQLiteCommand(sql, conn, tx)
                                upd.Parameters.AddWithValue("@r1", r1)
                                upd.Parameters.AddWithValue("@r2", r2)
                                upd.Parameters.AddWithValue("@r3", r3)
                                If hasAll Then upd.Parameters.AddWithValue("@all", r1 & "," & r2 & "," & r3)
                                upd.Parameters.AddWithValue("@id", id)
                                ' The returned total counts only rows that were rewritten.
                                affected += upd.ExecuteNonQuery()
                            End Using
                        Next
                        tx.Commit()
                    End Using
                End Using
            Catch ex As Exception
                LastError = ex.Message
                ' The count is reset to 0 because the rollback undoes every update counted before
                ' the failure.
                affected = 0
            End Try
            Return affected
        End Function

        ' ── 교육과정 매핑 카운트 (영역별) ──
        <Obsolete("Use GetAllMappedCountsUnified for 3-table aggregation (M7).")>
        Public Function GetAllMappedCounts(ByVal thak As Integer,
                                           Optional 연도 As String = "") As Dictionary(Of String, Integer)
            ' Area keys are compared ordinally, so names that differ only in case or form stay
            ' separate keys.
            Dim result As New Dictionary(Of String, Integer)(StringComparer.Ordinal)
            ' An empty year falls back to the application's current year setting.
            If 연도 = "" Then 연도 = AppSettings.gYear
            Try
                ' UNION ALL 로 단일 GROUP BY
                Using conn = EasyEduDb.GetConnection()
                    ' The three slot columns are stacked into one column before grouping, so each
                    ' non-empty slot counts once; a row holding the same area in two slots counts
                    ' 2 for that area.
                    Dim sql =
                        "SELECT 영역, COUNT(*) AS cnt FROM (" &
                        "  SELECT 관련영역1 AS 영역 FROM 교육과정 WHERE 학년=@h AND 연도=@y AND 관련영역1<>'' " &
                        "  UNION ALL" &
                        "  SELECT 관련영역2 AS 영역 FROM 교육과정 WHERE 학년=@h AND 연도=@y AND 관련영역2<>'' " &
                        "  UNION ALL" &
                        "  SELECT 관련영역3 AS 영역 FROM 교육과정 WHERE 학년=@h AND 연도=@y AND 관련영역3<>'' " &
                        ") GROUP BY 영역"
                    Using cmd As New SQLiteCommand(sql, conn)
                        cmd.Parameters.AddWithValue("@h", thak)
                        cmd.Parameters.AddWithValue("@y", 연도)
                        Using rdr As SQLiteDataReader = cmd.ExecuteReader()
                            While rdr.Read()
                                ' Group values are read with GetValue(...).ToString(), and an
                                ' empty area name is never added as a key.
                                Dim area = If(rdr.IsDBNull(0), "", rdr.GetValue(0).ToString())
                                Dim cnt = If(rdr.IsDBNull(1), 0, Convert.ToInt32(rdr.GetValue(1)))
                                If area <> "" Then result(area) = cnt
                            End While
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                LastError = ex.Message
                ' On failure the result is emptied rather than returned with only some areas
                ' filled.
                result.Clear()
            End Try
            Return result
        End Function

        ' ── 교육과정 행 조회 (RelatedAreaForm 용) ──
        <Obsolete("Use GetAllCurriculumUnified for 3-table aggregation (M7).")>
        Public Function GetAllCurriculum(ByVal thak As Integer,
                                         ByVal 학기필터 As String,
                                         ByVal 교과코드필터 As String,
                                         Optional 연도 As String = "") As DataTable
            If 연도 = "" Then 연도 = AppSettings.gYear
            ' The columns are declared before the query, so callers get the same schema even when
            ' there are no rows or an error occurs.
            Dim dt As New DataTable()
            dt.Columns.Add("교과코드", GetType(String))
            dt.Columns.Add("교과명", GetType(String))
            dt.Columns.Add("학기", GetType(String))
            dt.Columns.Add("순번", GetType(Integer))
            dt.Columns.Add("단원명", GetType(String))
            dt.Columns.Add("차시", GetType(String))
            dt.Columns.Add("학습주제", GetType(String))
            dt.Columns.Add("관련영역1", GetType(String))
            dt.Columns.Add("관련영역2", GetType(String))
            dt.Columns.Add("관련영역3", GetType(String))
            dt.Columns.Add("시수", GetType(String))
            dt.Columns.Add("id", GetType(Integer))

            Dim whereSem As String = ""
            ' An empty filter or "전체" means all semesters; likewise "" or "전과목" means all subject
            ' codes.
            If 학기필터 <> "" AndAlso 학기필터 <> "전체" Then whereSem = " AND 학기=@hk"
            Dim whereCode As String = ""
            If 교과코드필터 <> "" AndAlso 교과코드필터 <> "전과목" Then whereCode = " AND 교과코드=@cd"

            Try
                Using conn = EasyEduDb.GetConnection()
                    Dim sql =
                        "SELECT id, 학기, 교과코드, 교과명, 순번, 단원명, 차시, 학습주제, " &
                        "관련영역1, 관련영역2, 관련영역3, 시수 " &
                        "FROM 교육과정 WHERE 학년=@h AND 연도=@y" & whereSem & whereCode &
                        " ORDER BY 학기, 교과코드, 순번"

                    Using cmd As New SQLiteCommand(sql, conn)
                        cmd.Parameters.AddWithValue("@h", thak)
                        cmd.Parameters.AddWithValue("@y", 연도)
                        ' Filter parameters are added only when their WHERE fragment was appended,
                        ' so each placeholder has a value.
                        If whereSem <> "" Then cmd.Parameters.AddWithValue("@hk", 학기필터)
                        If whereCode <> "" Then cmd.Parameters.AddWithValue("@cd", 교과코드필터)
                        Using rdr As SQLiteDataReader = cmd.ExecuteReader()
                            While rdr.Read()
                                Dim row = dt.NewRow()
                                ' A NULL id becomes 0, which the update methods in this file
                                ' reject as an invalid id.
                                row("id") = If(rdr("id") Is DBNull.Value, 0, Convert.ToInt32(rdr("id")))
                                row("학기") = SafeStr(rdr, "학기")
                                row("교과코드") = SafeStr(rdr, "교과코드")
                                row("교과명") = SafeStr(rdr, "교과명")
                                ' 순번 is read as text and parsed; "3" becomes 3, while an empty or
                                ' non-numeric value becomes 0.
                                Dim oi As Integer = 0 : Integer.TryParse(SafeStr(rdr, "순번"), oi) : row("순번") = oi
                                row("단원명") = SafeStr(rdr, "단원명")
                                row("차시") = SafeStr(rdr, "차시")
                                row("학습주제") = SafeStr(rdr, "학습주제")
                                row("관련영역1") = SafeStr(rdr, "관련영역1")
                                row("관련영역2") = SafeStr(rdr, "관련영역2")
                                row("관련영역3") = SafeStr(rdr, "관련영역3")
                                row("시수") = SafeStr(rdr, "시수")
                                dt.Rows.Add(row)
                            End While
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                LastError = ex.Message
                ' On failure the rows are cleared but the columns stay, so the returned table
                ' keeps its schema.
                dt.Rows.Clear()
            End Try
            Return dt
        End Function

        ''' <summary>
        ''' Builds a pending entry from a row state; the area name is stripped of decoration and
        ''' trimmed, and null 날짜 or RelatedArea values become "".
        ''' </summary>
        Private Function MakePendingItem(ByVal 영역명 As String, ByVal st As AutoRowState, ByVal 근거 As String) As PendingItem
            Return New PendingItem With {
                .영역 = StripBuho(If(영역명, "")).Trim(),
                .출처 = st.출처,
                .id = st.id,
                .학기 = st.학기,
                .교과코드 = st.교과코드,
                .교과명 = st.교과명,
                .단원 = st.단원,
                .차시 = st.차시,
                .주제 = st.주제,
                .날짜 = If(st.날짜, ""),
                .근거 = 근거,
                .RelatedArea1 = If(st.RelatedArea1, ""),
                .RelatedArea2 = If(st.RelatedArea2, ""),
                .RelatedArea3 = If(st.RelatedArea3, "")
            }
        End Function

        ' ── 주제 순위 (baseKey) ──
        ' 사전 「주제」 정규화 키. 선행 「[…]/(…)」·숫자번호제목·장식부호·공백을 제거해
        ' 송수신 학습주제 / 사전 주제의 변형을 같은 바구니로 모은다.
        Private Function DictTopicKey(ByVal s As String) As String
            If String.IsNullOrEmpty(s) Then Return ""
            ' Line breaks are turned into spaces first, so the ^-anchored patterns below work on a
            ' single line.
            s = s.Replace(vbCrLf, " ").Replace(vbLf, " ").Trim()
            ' Only one leading bracket group is removed, e.g. "[1단원] 1. 물의 순환" becomes "1. 물의 순환".
            s = Regex.Replace(s, "^[\[\(【][^\]\)】]*[\]\)】]\s*", "")           ' 선행 [..] / (..) / 【..】
            s = Regex.Replace(s, "^[\s" & Regex.Escape(DictBuho) & "\-]+", "")  ' 선행 공백/장식부호
            ' A leading number heading of digits followed by "." or ")" is removed, so "1. 물의 순환"
            ' becomes "물의 순환".
            s = Regex.Replace(s, "^\d+\s*[.\)]\s*", "")                         ' 선행 번호 제목 "1. "
            s = Regex.Replace(s, "[" & Regex.Escape(DictBuho) & "]", "")       ' 본문 장식부호 제거
            ' All remaining whitespace is removed, so the example ends as the key "물의순환".
            Return Regex.Replace(s, "\s+", "").Trim()
        End Function

        ' 영역별 사전 주제 순위 (주제키 → (순위, 학교수, holders)). 중복 주제는 첫 순위 유지.
        Private Function GetDictTopicRank(ByVal grade As Integer, ByVal areaName As String, ByRef apiOk As Boolean) As Dictionary(Of String, Tuple(Of Integer, Integer, Integer))
            Dim areaKey = StripBuho(If(areaName, "")).Trim()
            ' The cache key combines grade and the normalized area name, so variants of one area
            ' name share a cache entry.
            Dim cacheKey = CStr(grade) & "|" & NormKanDictName(areaKey)
            SyncLock _dictTopicCache
                ' On a cache hit, apiOk is set to True; the method never sets apiOk to False, so
                ' on a miss it keeps whatever value the caller passed in.
                If _dictTopicCache.ContainsKey(cacheKey) Then
                    apiOk = True
                    Return _dictTopicCache(cacheKey)
                End If
            End SyncLock
            ' The lock covers only the cache check and the store, not the API call, so two threads
            ' that miss at the same time can both fetch, and the later store wins.
            Dim rank As New Dictionary(Of String, Tuple(Of Integer, Integer, Integer))(StringComparer.Ordinal)
            ' API 전용. 실패 시 rank 빈 채로 반환.
            Try
                ' When the server API is off or the area name is empty, an empty rank is returned
                ' without any request.
                If EduApiClient.UseServerApi() AndAlso areaKey <> "" Then
                    Dim dtR = EduApiClient.KanDictGet(grade, "", "", areaKey)
                    If dtR IsNot Nothing Then
                        apiOk = True
                        ' idx increases only for keys that are accepted and new, so ranks run 0,
                        ' 1, 2 … in API row order with no gaps.
                        Dim idx = 0
                        Dim hasHolders = dtR.Columns.Contains("holders")
                        For Each r As DataRow In dtR.Rows
                            Dim key = DictTopicKey(r("topic").ToString())
                            ' Keys shorter than 2 characters are dropped and do not use up a rank
                            ' number.
                            If key.Length < 2 Then Continue For  ' 주제가 너무 짧은 것 제외
                            ' For a repeated topic key, the first row's rank and counts are kept.
                            If Not rank.ContainsKey(key) Then
                                Dim sch As Integer = 0
                                Dim holders As Integer = 0
                                Integer.TryParse(r("schools").ToString(), sch)
                                ' The holders column is optional; when it is missing, or a count
                                ' does not parse, the value stays 0.
                                If hasHolders Then Integer.TryParse(r("holders").ToString(), holders)
                                rank(key) = Tuple.Create(idx, sch, holders)  ' topicRank, schoolCount, holderCount
                                idx += 1
                            End If
                        Next
                    End If
                End If
            Catch : End Try
            If apiOk Then
                ' apiOk 일 때만 캐시 (실패·미사용 → 재시도 가능).
                SyncLock _dictTopicCache
                    _dictTopicCache(cacheKey) = rank
                End SyncLock
            End If
            Return rank
        End Function

        ' ── 부호 체크 (e) 보조 ──
        ' 공백을 제거한 문자열과 '원문 문자 단위' 인덱스 매핑(map)을 함께 돌려준다.
        ' map(i) = 결과의 i 번째 문자가 온 원문 문자 인덱스.
        Private Function DespaceWithMap(ByVal s As String, ByRef map() As Integer) As String
            If String.IsNullOrEmpty(s) Then
                ' Empty input gives a zero-length map, not Nothing, so callers can read map.Length
                ' safely.
                map = New Integer(-1) {}
                Return ""
            End If
            Dim sb As New StringBuilder(s.Length)
            Dim lst As New List(Of Integer)(s.Length)
            ' Every non-whitespace character is kept with its source index, e.g. "가 나" gives "가나"
            ' and map {0, 2}.
            For i As Integer = 0 To s.Length - 1
                If Not Char.IsWhiteSpace(s(i)) Then
                    sb.Append(s(i))
                    lst.Add(i)
                End If
            Next
            map = lst.ToArray()
            Return sb.ToString()
        End Function

        ' ── 부호 체크 (e) 통합 어휘 ──
        ' 영역명 목록 ∪ 표준 보호어. 영역명은 StripBuho+Despace 로 정규화, 중복 제외.
        Private Function BuildGuardVocab(ByVal areaNames As IEnumerable(Of String)) As List(Of String)
            ' Area names are added first, in input order, then any standard guard terms not
            ' already present, all deduplicated by ordinal comparison.
            Dim vocab As New List(Of String)()
            Dim seen As New HashSet(Of String)(StringComparer.Ordinal)
            If areaNames IsNot Nothing Then
                For Each a In areaNames
                    ' Null names become "", and names that are empty after stripping and removing
                    ' spaces are skipped.
                    Dim k = Despace(StripBuho(If(a, "")))
                    If k <> "" AndAlso seen.Add(k) Then vocab.Add(k)
                Next
            End If
            ' 표준 보호어 — 중복 제외
            For Each s In StdGuardTerms
                If seen.Add(s) Then vocab.Add(s)
            Next
            Return vocab
        End Function

        Private Function IsHangulSyllable(ByVal ch As Char) As Boolean
            ' Covers only precomposed Hangul syllables (U+AC00–U+D7A3), not separate jamo.
            Return ch >= ChrW(&HAC00) AndAlso ch <= ChrW(&HD7A3)
        End Function

        ' 단독 키워드 히트 판정.
        ' ns: 원문에서 공백을 제거한 문자열 / orig: 원문 / map: (i)→원문 인덱스.
        ' ① key 가 어휘의 더 긴 단어 내부에 포함되어 있으면 히트 취소.
        ' ② 원문에서 key 가 공백을 사이에 두고 걸쳐 있고 바로 앞이 한글 음절이면 단어 내부로 보아 히트 취소.
        Private Function HasStandaloneHit(ByVal ns As String, ByVal orig As String, ByVal map() As Integer,
                                          ByVal key As String, ByVal vocab As List(Of String)) As Boolean
            If String.IsNullOrEmpty(ns) OrElse String.IsNullOrEmpty(key) Then Return False
            ' Every occurrence of key in the space-free text is checked, and the first that
            ' survives both tests counts as a hit.
            Dim pos As Integer = ns.IndexOf(key, StringComparison.Ordinal)
            While pos >= 0
                ' ① key 가 보호된 긴 어휘의 내부인지 검사
                Dim subsumed As Boolean = False
                For Each w As String In vocab
                    ' Only vocabulary words longer than key can cancel a match.
                    If w.Length <= key.Length Then Continue For
                    ' The search inside w starts at index 1, so key must sit after w's first
                    ' character; with w="자연환경" and key="환경", ip is 2.
                    Dim ip As Integer = w.IndexOf(key, 1, StringComparison.Ordinal)
                    While ip >= 1
                        ' ws is where w would start in ns if this occurrence of key were at offset
                        ' ip inside w; the match is cancelled when ns really holds w there.
                        Dim ws As Integer = pos - ip
                        If ws >= 0 AndAlso ws + w.Length <= ns.Length AndAlso
                           String.CompareOrdinal(ns, ws, w, 0, w.Length) = 0 Then
                            subsumed = True : Exit While
                        End If
                        ' Later positions of key inside the same word are tried too, so a key that
                        ' occurs twice in w is checked at both offsets.
                        ip = w.IndexOf(key, ip + 1, StringComparison.Ordinal)
                    End While
                    If subsumed Then Exit For
                Next

                ' ② 앞 음절 체크
                If Not subsumed AndAlso map IsNot Nothing AndAlso orig IsNot Nothing AndAlso
                   pos + key.Length - 1 < map.Length Then
                    Dim so As Integer = map(pos)
                    Dim e As Integer = map(pos + key.Length - 1)
                    ' The map turns the first and last key characters back into positions in the
                    ' original text; a span longer than key means whitespace fell inside, e.g. key
                    ' "자연" in "자 연" spans 3.
                    Dim multi As Boolean = (e - so + 1) > key.Length   ' 원문에서 중간에 공백이 낀 다음절
                    ' A split match is cancelled only when a Hangul syllable sits right before it,
                    ' e.g. in "대자 연" the preceding "대" cancels the match.
                    If multi AndAlso so > 0 AndAlso IsHangulSyllable(orig(so - 1)) Then subsumed = True
                End If

                If Not subsumed Then Return True   ' ③ 단독 히트 잔존 → 등록 후보

                ' The search resumes one character after pos, so overlapping occurrences are also
                ' tested.
                pos = ns.IndexOf(key, pos + 1, StringComparison.Ordinal)
            End While
            ' Reached only when there was no occurrence or every occurrence was cancelled.
            Return False
        End Function

    End Module
End Namespace
