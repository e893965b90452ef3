' Normalizes area and topic names so that dictionary area labels can be matched against a school's
' own area list, and writes chosen related areas into the three 관련영역 slots of 교육과정 rows. Each
' write path also stores the three slot values joined by commas in 관련영역전체 and stamps 수정일 with
' local time, which keeps the combined column in step with the slots. GetStatusSummary compares
' planned hours from the master list with per-semester mapped counts, and adds warning rows for
' counted areas that are not in that list. The nested classes carry counts, preview items and
' per-row working state between the mapping steps.
Imports System.Data.SQLite
Imports System.Text.RegularExpressions
Imports EasyEdu2027.Common

Namespace Data
Partial Public Module RelatedAreaService

    ''' <summary>
    ''' Returns True for topics that name no subject of their own: under two characters after
    ''' Despace, under two once bracketed parts and punctuation are removed, containing a 심화/보충
    ''' compound, or exactly equal to one of the generic filler words.
    ''' </summary>
    Private Function IsVagueTopic(topic As String) As Boolean
        Dim t As String = If(topic, "").Trim()
        If Despace(t).Length < 2 Then Return True
        ' Opening and closing brackets may be any of ASCII, full-width, square or lenticular, and
        ' they need not pair up. The match is replaced by a space rather than removed, so the
        ' words on either side stay apart until Despace runs.
        Dim s As String = Regex.Replace(t, "[\(（\[【][^\)）\]】]*[\)）\]】]", " ")
        s = Regex.Replace(Despace(s), "[.·・‧,、/\\\-–—~〜:;]", "")
        If s.Length < 2 Then Return True
        ' Compounds are tested by containment, so a longer topic that includes 심화보충 is also vague.
        ' The word list below needs an exact match.
        If s.Contains("심화보충") OrElse s.Contains("보충심화") Then Return True
        Dim vague As String() = New String() {"심화", "보충", "심화학습", "보충학습", "자유주제", "기타활동", "기타", "여유시간", "예비시간"}
        For Each w As String In vague
            If s = w Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the first item whose name normalizes to the same key as the area, and returns that
    ''' item with its original text and any mark. If nothing matches, the area itself is returned,
    ''' so callers always get a label back.
    ''' </summary>
    Public Function MapDictAreaToSchoolItem(area As String, items As IEnumerable(Of String)) As String
        If String.IsNullOrEmpty(area) OrElse items Is Nothing Then Return area
        Dim key As String = NormKanDictName(area)
        ' An area that normalizes to "" would equal every item that also normalizes to "", so the
        ' area is returned without searching.
        If key = "" Then Return area
        For Each item As String In items
            If String.IsNullOrEmpty(item) Then Continue For
            Dim nm As String = StripBuho(item)
            ' Removes a leading list number, so "1. 안전" and "2)안전" both compare as "안전".
            nm = Regex.Replace(nm, "^\d+\s*[.)]?\s*", "")
            If NormKanDictName(nm) = key Then Return item
        Next
        Return area
    End Function

    ''' <summary>
    ''' Builds the comparison key: trims the input, removes every character found in DictBuho, and
    ''' cuts at the first ASCII or full-width parenthesis unless it sits at index 0. It then removes
    ''' spaces and tabs, drops a trailing "교육", and after that a trailing "교". Example: "인성교육 (학교)"
    ''' becomes "인성교육", then "인성". Both endings can apply in turn: "학교교육" becomes "학교", then "학".
    ''' </summary>
    Public Function NormKanDictName(s As String) As String
        If String.IsNullOrEmpty(s) Then Return ""
        s = s.Trim()
        s = Regex.Replace(s, "[" & Regex.Escape(DictBuho) & "]", "")
        Dim p As Integer = s.IndexOf("("c)
        If p > 0 Then s = s.Substring(0, p)
        p = s.IndexOf("（"c)
        If p > 0 Then s = s.Substring(0, p)
        s = s.Replace(" ", "").Replace(vbTab, "").Trim()
        If s.EndsWith("교육") Then s = s.Substring(0, s.Length - 2)
        If s.EndsWith("교") AndAlso s.Length > 1 Then s = s.Substring(0, s.Length - 1)
        Return s
    End Function

    ''' <summary>
    ''' Returns a key of at least three characters, or "". The string is cut at the first "(", and
    ''' then only the first listed suffix that still leaves three characters is removed. Longer
    ''' suffixes come before "교육", so "성폭력예방교육" (7 chars) loses "예방교육" and yields "성폭력", not
    ''' "성폭력예방".
    ''' </summary>
    Private Function CoreKeyNS(nm As String) As String
        Dim k As String = Despace(nm)
        If k = "" Then Return ""
        Dim p As Integer = k.IndexOf("("c)
        If p > 0 Then k = k.Substring(0, p)
        Dim suffixes As String() = New String() {"예방교육", "이해교육", "인권교육", "교육", "지도"}
        For Each suffix As String In suffixes
            If k.Length - suffix.Length >= 3 AndAlso k.EndsWith(suffix, StringComparison.Ordinal) Then
                k = k.Substring(0, k.Length - suffix.Length)
                Exit For
            End If
        Next
        If k.Length < 3 Then Return ""
        Return k
    End Function

    ''' <summary>
    ''' Overwrites all three slots of one row, turning Nothing into "". A non-positive id does
    ''' nothing. Empty slots keep their commas, so "A", "", "" is stored as "A,,". Database errors
    ''' reach the caller.
    ''' </summary>
    Public Sub UpdateMapping(id As Integer, 관련영역1 As String, 관련영역2 As String, 관련영역3 As String)
        If Not (id > 0) Then Return
        Try
            Using conn As SQLiteConnection = EasyEduDb.GetConnection()
                Dim r1 As String = If(관련영역1, "")
                Dim r2 As String = If(관련영역2, "")
                Dim r3 As String = If(관련영역3, "")
                Dim allText As String = r1 & "," & r2 & "," & r3
                Dim sql As String = "UPDATE 교육과정 SET 관련영역1=@r1, 관련영역2=@r2, 관련영역3=@r3, 관련영역전체=@all, 수정일=datetime('now','localtime') WHERE id=@id"
                Using cmd As New SQLiteCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@r1", r1)
                    cmd.Parameters.AddWithValue("@r2", r2)
                    cmd.Parameters.AddWithValue("@r3", r3)
                    cmd.Parameters.AddWithValue("@all", allText)
                    cmd.Parameters.AddWithValue("@id", id)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Writes all items in one transaction through one prepared command and returns the total rows
    ''' affected. An id with no row adds 0, and items with a non-positive id are skipped. If any
    ''' exception occurs, Commit is never reached, the transaction is disposed uncommitted, and the
    ''' method returns 0 instead of throwing.
    ''' </summary>
    Public Function UpdateMappings(items As List(Of Tuple(Of Integer, String, String, String))) As Integer
        If items Is Nothing OrElse items.Count = 0 Then Return 0
        Dim count As Integer = 0
        Try
            Using conn As SQLiteConnection = EasyEduDb.GetConnection()
                Using tx As SQLiteTransaction = conn.BeginTransaction()
                    Dim sql As String = "UPDATE 교육과정 SET 관련영역1=@r1, 관련영역2=@r2, 관련영역3=@r3, 관련영역전체=@all, 수정일=datetime('now','localtime') WHERE id=@id"
                    Using cmd As New SQLiteCommand(sql, conn, tx)
                        ' The parameters are created once with fixed types, so each pass of the
                        ' loop only assigns values.
                        Dim p1 As SQLiteParameter = cmd.Parameters.Add("@r1", DbType.String)
                        Dim p2 As SQLiteParameter = cmd.Parameters.Add("@r2", DbType.String)
                        Dim p3 As SQLiteParameter = cmd.Parameters.Add("@r3", DbType.String)
                        Dim pAll As SQLiteParameter = cmd.Parameters.Add("@all", DbType.String)
                        Dim pId As SQLiteParameter = cmd.Parameters.Add("@id", DbType.Int32)
                        For Each item As Tuple(Of Integer, String, String, String) In items
                            If Not (item.Item1 > 0) Then Continue For
                            Dim r1 As String = If(item.Item2, "")
                            Dim r2 As String = If(item.Item3, "")
                            Dim r3 As String = If(item.Item4, "")
                            p1.Value = r1
                            p2.Value = r2
                            p3.Value = r3
                            pAll.Value = r1 & "," & r2 & "," & r3
                            pId.Value = item.Item1
                            count += cmd.ExecuteNonQuery()
                        Next
                    End Using
                    tx.Commit()
                End Using
            End Using
        Catch ex As Exception
            count = 0
        End Try
        Return count
    End Function

    ''' <summary>
    ''' For each id, reads the current slots and puts 영역명 into the first empty one. Rows are left
    ''' unchanged if they are not found, already hold the area in any slot, or have all three slots
    ''' filled. Every read and write shares one transaction, committed only after the whole list is
    ''' processed, so an exception leaves none of the rows changed.
    ''' </summary>
    Public Sub ApplyAreaToRows(ids As List(Of Integer), 영역명 As String)
        If ids Is Nothing OrElse ids.Count = 0 Then Return
        If String.IsNullOrEmpty(영역명) Then Return
        Try
            Using conn As SQLiteConnection = EasyEduDb.GetConnection()
                Using tx As SQLiteTransaction = conn.BeginTransaction()
                    Dim selectSql As String = "SELECT 관련영역1, 관련영역2, 관련영역3 FROM 교육과정 WHERE id=@id"
                    Dim updateSql As String = "UPDATE 교육과정 SET 관련영역1=@r1, 관련영역2=@r2, 관련영역3=@r3, 관련영역전체=@all, 수정일=datetime('now','localtime') WHERE id=@id"
                    For Each rowId As Integer In ids
                        Dim r1 As String = ""
                        Dim r2 As String = ""
                        Dim r3 As String = ""
                        Using cmd As New SQLiteCommand(selectSql, conn, tx)
                            cmd.Parameters.AddWithValue("@id", rowId)
                            Using reader As SQLiteDataReader = cmd.ExecuteReader()
                                If reader.Read() Then
                                    r1 = If(reader.IsDBNull(0), "", reader.GetString(0))
                                    r2 = If(reader.IsDBNull(1), "", reader.GetString(1))
                                    r3 = If(reader.IsDBNull(2), "", reader.GetString(2))
                                Else
                                    ' Continue For leaves the Using blocks, so the reader and
                                    ' select command are disposed before the next id is read.
                                    Continue For
                                End If
                            End Using
                        End Using
                        ' 이미 이 영역이 지정된 행은 건너뜀
                        If r1 = 영역명 OrElse r2 = 영역명 OrElse r3 = 영역명 Then Continue For
                        ' Example: slots "A", "", "B" with area "C" fill slot 2, and 관련영역전체
                        ' becomes "A,C,B".
                        If String.IsNullOrEmpty(r1) Then
                            r1 = 영역명
                        ElseIf String.IsNullOrEmpty(r2) Then
                            r2 = 영역명
                        ElseIf String.IsNullOrEmpty(r3) Then
                            r3 = 영역명
                        Else
                            Continue For
                        End If
                        Using upd As New SQLiteCommand(updateSql, conn, tx)
                            upd.Parameters.AddWithValue("@r1", r1)
                            upd.Parameters.AddWithValue("@r2", r2)
                            upd.Parameters.AddWithValue("@r3", r3)
                            upd.Parameters.AddWithValue("@all", r1 & "," & r2 & "," & r3)
                            upd.Parameters.AddWithValue("@id", rowId)
                            upd.ExecuteNonQuery()
                        End Using
                    Next
                    tx.Commit()
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' On the first call for a given thak, EnsureMasterFromWeb runs if GetMasterList returns no
    ''' rows. The value is added to _masterWebTried before the attempt, so a failed fetch is not
    ''' retried, and its errors are ignored. The returned table always has the seven columns, even
    ''' if building the rows fails.
    ''' </summary>
    Public Function GetStatusSummary(thak As Integer) As DataTable
        Try
            If Not _masterWebTried.Contains(thak) Then
                _masterWebTried.Add(thak)
                If GetMasterList(thak).Rows.Count = 0 Then EnsureMasterFromWeb(thak)
            End If
        Catch ex As Exception
        End Try

        Dim dt As New DataTable()
        dt.Columns.Add("부호", GetType(String))
        dt.Columns.Add("영역명", GetType(String))
        dt.Columns.Add("계획", GetType(Integer))
        dt.Columns.Add("1학기", GetType(Integer))
        dt.Columns.Add("2학기", GetType(Integer))
        dt.Columns.Add("합계", GetType(Integer))
        dt.Columns.Add("비고", GetType(String))

        Try
            Dim master As DataTable = GetMasterList(thak)
            Dim counts As Dictionary(Of String, MappedCount) = GetAllMappedCountsUnified(thak, "")
            Dim used As New HashSet(Of String)(StringComparer.Ordinal)
            For Each row As DataRow In master.Rows
                Dim buho As String = If(row("부호") Is DBNull.Value, "", row("부호").ToString().Trim())
                Dim name As String = If(row("영역명") Is DBNull.Value, "", row("영역명").ToString().Trim())
                If name = "" Then Continue For
                Dim plan As Integer = 0
                ' An empty or non-numeric 시수 leaves the plan at 0.
                Integer.TryParse(If(row("시수") Is DBNull.Value, "", row("시수").ToString().Trim()), plan)
                Dim sem1 As Integer = 0
                Dim sem2 As Integer = 0
                ' Looks up counts by the exact name first, then by the name with its leading mark
                ' stripped. Matched keys go into used so the loop below does not report them
                ' again.
                Dim key As String = If(counts.ContainsKey(name), name, StripBuho(name).Trim())
                If counts.ContainsKey(key) Then
                    sem1 = counts(key).Sem1
                    sem2 = counts(key).Sem2
                    used.Add(key)
                End If
                Dim total As Integer = sem1 + sem2
                Dim diff As Integer = total - plan
                Dim nr As DataRow = dt.NewRow()
                nr("부호") = buho
                ' The display name puts the mark back in front of the name, with no space between
                ' them.
                nr("영역명") = If(buho <> "", buho & name, name)
                nr("계획") = plan
                nr("1학기") = sem1
                nr("2학기") = sem2
                nr("합계") = total
                ' 비고 shows total minus plan with a sign. For example, plan 10 with 4 + 8 gives
                ' "+2", plan 10 with 7 gives "-3", and an exact match gives "0".
                If diff > 0 Then
                    nr("비고") = "+" & CStr(diff)
                ElseIf diff = 0 Then
                    nr("비고") = "0"
                Else
                    nr("비고") = diff.ToString()
                End If
                dt.Rows.Add(nr)
            Next

            ' 목록에 없는 영역으로 매핑된 진단
            For Each kv As KeyValuePair(Of String, MappedCount) In counts
                ' Counted areas that matched no master row and have a positive total become ⚠ rows
                ' with plan 0 and 비고 "목록밖".
                If used.Contains(kv.Key) Then Continue For
                Dim s1 As Integer = kv.Value.Sem1
                Dim s2 As Integer = kv.Value.Sem2
                If Not (s1 + s2 > 0) Then Continue For
                Dim extra As DataRow = dt.NewRow()
                extra("부호") = ""
                extra("영역명") = "⚠ " & kv.Key
                extra("계획") = 0
                extra("1학기") = s1
                extra("2학기") = s2
                extra("합계") = s1 + s2
                extra("비고") = "목록밖"
                dt.Rows.Add(extra)
            Next
        Catch ex As Exception
        End Try
        ' After an error, the table holds the rows added before the failure.
        Return dt
    End Function

    ''' <summary>
    ''' Removes one leading character, plus any whitespace after it, only when that character is not
    ''' a Hangul syllable (U+AC00–U+D7AF), not a compatibility jamo (U+3131–U+318F), and not a
    ''' letter or digit. For example, "★ 안전" becomes "안전", while "안전" is returned unchanged.
    ''' </summary>
    Public Function StripBuho(s As String) As String
        If String.IsNullOrEmpty(s) Then Return s
        Dim c As Char = s(0)
        If c >= ChrW(&HAC00) AndAlso Not c > ChrW(&HD7AF) Then
            Return s
        ElseIf c >= ChrW(&H3131) AndAlso Not c > ChrW(&H318F) Then
            Return s
        ElseIf Char.IsLetterOrDigit(c) Then
            Return s
        Else
            Return s.Substring(1).TrimStart()
        End If
    End Function

    ''' <summary>
    ''' Returns "" when the column is missing (GetOrdinal throws), when the value is DBNull, or when
    ''' reading fails for any other reason. Other values are converted with ToString.
    ''' </summary>
    Private Function SafeStr(reader As SQLiteDataReader, colName As String) As String
        Try
            Dim ord As Integer = reader.GetOrdinal(colName)
            If reader.IsDBNull(ord) Then Return ""
            Return reader.GetValue(ord).ToString()
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Per-area mapped counts for each semester. Total is always computed from the two and is never
    ''' stored.
    ''' </summary>
    Public Class MappedCount
        Public Property Sem1 As Integer
        Public Property Sem2 As Integer
        Public ReadOnly Property Total As Integer
            Get
                Return Sem1 + Sem2
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Every collection is created at construction, so callers can add entries or read counts
    ''' without null checks. The per-area dictionaries are keyed by area name.
    ''' </summary>
    Public Class AutoAddResult
        Public Property TotalMapped As Integer
        Public Property AreaCount As Integer
        Public Property ByArea As New Dictionary(Of String, Integer)
        Public Property ByAreaQuota As New Dictionary(Of String, Integer)   ' 영역별 목표(계획)
        Public Property ByAreaExisting As New Dictionary(Of String, Integer) ' 기존
        Public Property ByAreaSubject As New Dictionary(Of String, Integer)  ' 교과 추가분
        Public Property ByAreaHangsa As New Dictionary(Of String, Integer)
        Public Property ByAreaGojeong As New Dictionary(Of String, Integer)
        Public Property ByAreaAchievementOnly As New Dictionary(Of String, Integer)
        Public Property Examples As New List(Of String)
        Public Property Message As String = ""
        Public Property DictApiOk As Boolean = False
        Public Property DictTopics As Integer = 0
        Public Property DictOnly As Integer = 0
        Public Property NoDateSkipped As Integer = 0  ' 날짜 없어 제외된 항목
        Public Property Removed As New List(Of PendingItem)        ' 제거된 진단 행
        Public Property RelaxedCount As Integer = 0
        Public Property ShortageNotes As New List(Of String)       ' 영역별 미달성(목표까지 못 채운 분량)
        Public Property ByAreaRemoved As New Dictionary(Of String, Integer)   ' 영역별 제거 수
        Public Property ByAreaHandKept As New Dictionary(Of String, Integer)
        Public Property ByAreaDictOnly As New Dictionary(Of String, Integer)
        ' ── 계산(PendingItem)과 DB 반영(UpdateMappings) 분리 ──
        Public Property Pending As New List(Of PendingItem)        ' 미리보기 대상 신규 매핑
        Public Property ExistingRows As New List(Of PendingItem)   ' 이미 영역 매핑된 기존 진단
    End Class

    ''' <summary>
    ''' Every string field defaults to "" and 동작 defaults to "추가", so a new item is never
    ''' Nothing-valued.
    ''' </summary>
    Public Class PendingItem
        Public 영역 As String = ""    ' 지정된 영역명
        Public 출처 As String = ""    ' 매핑 출처
        Public id As Integer = 0
        Public 학기 As String = ""
        Public 교과코드 As String = ""
        Public 교과명 As String = ""
        Public 단원 As String = ""
        Public 차시 As String = ""
        Public 주제 As String = ""
        Public 날짜 As String = ""
        Public 근거 As String = ""
        Public 동작 As String = "추가"
        Public 완화 As Boolean = False
        Public RelatedArea1 As String = ""
        Public RelatedArea2 As String = ""
        Public RelatedArea3 As String = ""
    End Class

    ''' <summary>
    ''' Working state for one row. Unlike PendingItem, its string fields start as Nothing and must
    ''' be set before use.
    ''' </summary>
    Private Class AutoRowState
        Public 출처 As String
        Public id As Integer, 학기 As String, 교과코드 As String, 교과명 As String
        Public 단원 As String, 차시 As String, RelatedArea1 As String, RelatedArea2 As String, RelatedArea3 As String
        Public baseText As String, Competency As String
        Public baseNS As String, CompetencyNoSpace As String
        Public baseMap As Integer(), haekMap As Integer()
        Public 주제 As String, 날짜 As String
        Public hasDate As Boolean
        Public changed As Boolean
    End Class

    ''' <summary>
    ''' Links one row's state to a candidate area, holding that candidate's score, match flags and
    ''' dictionary counts.
    ''' </summary>
    Private Class AreaCand
        Public State As AutoRowState
        Public idx As Integer
        Public score As Integer
        Public hitBaseFull As Boolean, hitBaseCore As Boolean, hitHaekFull As Boolean, hitHaekCore As Boolean
        Public inBase As Boolean, inHaek As Boolean, inDict As Boolean, inDictTopic As Boolean
        Public dictSchools As Integer, dictHolders As Integer
    End Class

    Public Class UnsetTagInfo
        Public Tag As String = ""
        Public Count As Integer = 0
        Public OrigVariants As New List(Of String)
    End Class

    ''' <summary>
    ''' ByTag compares keys ordinally, so tags that differ in case or character form are counted
    ''' separately.
    ''' </summary>
    Public Class ReplaceTagsResult
        Public RowsChanged As Integer = 0
        Public SlotsReplaced As Integer = 0
        Public SlotsCleared As Integer = 0
        Public ByTag As New Dictionary(Of String, Integer)(StringComparer.Ordinal)
    End Class

End Module
End Namespace
