' Decides which fixed timetable cells from a JSON payload can be applied and which collide with
' protected slots. Protected slots are "day|period" strings built in one of three ways: from every
' non-empty entry of a weekly JSON plan, from only those entries whose parsed class matches a
' grade and section, or from DataTable rows with a day and start/end periods. ParseFixedPayload
' turns the payload into FixedCell lists whose SlotKey uses the same format, and Detect then
' splits the cells by membership in a set. Callers build a set and parse the payload first, then
' pass both to Detect. Parsing problems are swallowed and yield empty or partial results instead
' of exceptions.
Imports System.Text
Imports System.Text.Json

Public Module YearReceiveProtect
    ''' <summary>
    ''' Kind records which payload property the cell came from, and Raw keeps every field as text;
    ''' DayKey and Period are derived from its "요일" and "교시" entries.
    ''' </summary>
    Public Class FixedCell
        Public Kind As String = ""
        Public DayKey As String = ""
        Public DayKo As String = ""
        Public Period As Integer = 0
        Public DateStr As String = ""
        Public Raw As Dictionary(Of String, String)
        ''' <summary>
        ''' DayKey "tue" with Period 4 gives "tue|4", the same shape as the protected-set entries;
        ''' an empty DayKey gives "|4".
        ''' </summary>
        Public ReadOnly Property SlotKey As String
            Get
                Return DayKey & "|" & Period
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Detect fills these lists, and each input cell lands in exactly one of them. Conflicts mixes
    ''' both kinds of cell, which Kind tells apart.
    ''' </summary>
    Public Class ConflictResult
        Public ApplyGyogwa As New List(Of FixedCell)
        Public Apply고정 As New List(Of FixedCell)
        Public Conflicts As New List(Of FixedCell)
    End Class
    ''' <summary>
    ''' Only the first character of a Korean day name is read, so "월요일" and "월" both give "mon".
    ''' Other input is lowercased and matched by prefix, so "Wednesday" gives "wed". Null, blank or
    ''' unmatched input gives "".
    ''' </summary>
    Public Function DayKo2En(ko As String) As String
        Dim s As String = (If(ko, "")).Trim()
        If s = "" Then Return ""
        Dim head As String = s.Substring(0, 1)
        Select Case head
            Case "월" : Return "mon"
            Case "화" : Return "tue"
            Case "수" : Return "wed"
            Case "목" : Return "thu"
            Case "금" : Return "fri"
            Case "토" : Return "sat"
            Case "일" : Return "sun"
        End Select
        Dim lo As String = s.ToLowerInvariant()
        For Each k As String In DayKeys
            If lo.StartsWith(k) Then Return k
        Next
        Return ""
    End Function
    ''' <summary>
    ''' These are also the property names read from each week object. "sun" is not in the list, so
    ''' the English fallback cannot return it and the weekly sets never hold sun slots.
    ''' </summary>
    Private ReadOnly DayKeys() As String = {"mon", "tue", "wed", "thu", "fri", "sat"}
    Public Function BuildJeondamProtectedSet(weeksJson As String) As HashSet(Of String)
        Dim set_ As New HashSet(Of String)
        If String.IsNullOrWhiteSpace(weeksJson) Then Return set_
        ' Malformed JSON or any later exception is swallowed, returning whatever was collected
        ' before the failure.
        Try
            Using doc As JsonDocument = JsonDocument.Parse(weeksJson)
                Dim root As JsonElement = doc.RootElement
                Dim weeksEl As JsonElement
                If Not root.TryGetProperty("weeks", weeksEl) Then Return set_
                If weeksEl.ValueKind <> JsonValueKind.Array Then Return set_
                For Each w As JsonElement In weeksEl.EnumerateArray()
                    For Each dk As String In DayKeys
                        Dim arr As JsonElement
                        If w.TryGetProperty(dk, arr) AndAlso arr.ValueKind = JsonValueKind.Array Then
                            ' The period is the 1-based array position and is counted for every
                            ' element, so blank or non-string entries still use up a period: ["",
                            ' "X"] under "mon" adds "mon|2".
                            Dim p As Integer = 0
                            For Each el As JsonElement In arr.EnumerateArray()
                                p += 1
                                Dim s As String = ""
                                If el.ValueKind = JsonValueKind.String Then s = el.GetString()
                                ' Entries from all weeks are merged, and the set collapses repeats
                                ' of the same slot.
                                If Not String.IsNullOrWhiteSpace(s) Then set_.Add(dk & "|" & p)
                            Next
                        End If
                    Next
                Next
            End Using
        Catch
        End Try
        Return set_
    End Function
    Public Function BuildJeondamProtectedSetForClass(weeksJson As String, g As Integer, b As Integer) As HashSet(Of String)
        Dim set_ As New HashSet(Of String)
        If String.IsNullOrWhiteSpace(weeksJson) Then Return set_
        Try
            Using doc As JsonDocument = JsonDocument.Parse(weeksJson)
                Dim root As JsonElement = doc.RootElement
                Dim weeksEl As JsonElement
                If Not root.TryGetProperty("weeks", weeksEl) Then Return set_
                If weeksEl.ValueKind <> JsonValueKind.Array Then Return set_
                For Each w As JsonElement In weeksEl.EnumerateArray()
                    For Each dk As String In DayKeys
                        Dim arr As JsonElement
                        If w.TryGetProperty(dk, arr) AndAlso arr.ValueKind = JsonValueKind.Array Then
                            Dim p As Integer = 0
                            For Each el As JsonElement In arr.EnumerateArray()
                                p += 1
                                Dim s As String = ""
                                If el.ValueKind = JsonValueKind.String Then s = el.GetString()
                                If String.IsNullOrWhiteSpace(s) Then Continue For
                                Dim sg As Integer = 0
                                Dim sb As Integer = 0
                                ' The slot is kept only when the values left in sg and sb after
                                ' this call equal g and b; both start at 0.
                                Modules.Weekly.WeeklyPlanService.ParseJeondamClass(s, sg, sb)
                                If sg = g AndAlso sb = b Then set_.Add(dk & "|" & p)
                            Next
                        End If
                    Next
                Next
            End Using
        Catch
        End Try
        Return set_
    End Function
    Public Function Build비교과ProtectedSet(dt As DataTable, g As Integer, b As Integer) As HashSet(Of String)
        Dim set_ As New HashSet(Of String)
        If dt Is Nothing Then Return set_
        For Each r As DataRow In dt.Rows
            ' An exception while reading one row skips only that row.
            Try
                Dim t학년 As Integer = IntCol(r, "대상학년")
                Dim t반 As Integer = IntCol(r, "대상반")
                If t학년 <> g Then Continue For
                ' 대상반 0 covers every section of grade g.
                If t반 <> 0 AndAlso t반 <> b Then Continue For
                Dim dk As String = DayKo2En(StrCol(r, "요일"))
                If dk = "" Then Continue For
                Dim 시작 As Integer = DigitsOf(StrCol(r, "시작시간"))
                Dim 종료 As Integer = DigitsOf(StrCol(r, "종료시간"))
                If 시작 <= 0 Then Continue For
                ' A missing or earlier end collapses the range to one period. Start 3 with end 5
                ' adds periods 3, 4 and 5; start 2 with an empty end adds only 2.
                If 종료 < 시작 Then 종료 = 시작
                For p As Integer = 시작 To 종료
                    set_.Add(dk & "|" & p)
                Next
            Catch
            End Try
        Next
        Return set_
    End Function
    Public Function ParseFixedPayload(payloadJson As String) As Tuple(Of List(Of FixedCell), List(Of FixedCell))
        Dim 교 As New List(Of FixedCell)
        Dim 고 As New List(Of FixedCell)
        ' Item1 holds cells from "교과고정" and Item2 holds cells from "고정시간"; if parsing fails, both
        ' come back empty.
        If String.IsNullOrWhiteSpace(payloadJson) Then Return Tuple.Create(교, 고)
        Try
            Using doc As JsonDocument = JsonDocument.Parse(payloadJson)
                Dim root As JsonElement = doc.RootElement
                교 = ParseArray(root, "교과고정", "교과고정")
                고 = ParseArray(root, "고정시간", "고정시간")
            End Using
        Catch
        End Try
        Return Tuple.Create(교, 고)
    End Function
    Private Function ParseArray(root As JsonElement, prop As String, kind As String) As List(Of FixedCell)
        Dim lst As List(Of FixedCell) = New List(Of FixedCell)
        Dim arr As JsonElement
        If Not root.TryGetProperty(prop, arr) Then Return lst
        If arr.ValueKind <> JsonValueKind.Array Then Return lst
        For Each el As JsonElement In arr.EnumerateArray()
            If el.ValueKind <> JsonValueKind.Object Then Continue For
            Dim raw As Dictionary(Of String, String) = New Dictionary(Of String, String)()
            For Each field As JsonProperty In el.EnumerateObject()
                Dim v As String = ""
                Select Case field.Value.ValueKind
                    Case JsonValueKind.String : v = field.Value.GetString()
                    ' Numbers keep their JSON text, so 3 becomes "3" and 3.0 stays "3.0". Null,
                    ' objects and arrays become "", and a repeated property name keeps the last
                    ' value.
                    Case JsonValueKind.Number : v = field.Value.GetRawText()
                    Case JsonValueKind.True : v = "True"
                    Case JsonValueKind.False : v = "False"
                    Case Else : v = ""
                End Select
                raw(field.Name) = If(v, "")
            Next
            Dim fc As New FixedCell With {.Kind = kind, .Raw = raw}
            fc.DayKo = DictGet(raw, "요일")
            fc.DayKey = DayKo2En(fc.DayKo)
            ' "5교시" gives 5. A missing or digitless value gives 0, which Detect never treats as a
            ' conflict.
            fc.Period = DigitsOf(DictGet(raw, "교시"))
            fc.DateStr = DictGet(raw, "날짜")
            lst.Add(fc)
        Next
        Return lst
    End Function
    Public Function Detect(gyogwa As List(Of FixedCell), gojeong As List(Of FixedCell), protectedSet As HashSet(Of String)) As ConflictResult
        Dim res As New ConflictResult
        ' A null set is treated as empty, so every cell is applied.
        If protectedSet Is Nothing Then protectedSet = New HashSet(Of String)
        If gyogwa IsNot Nothing Then
            For Each f As FixedCell In gyogwa
                ' Cells without a day key or a positive period cannot be checked against the set
                ' and go straight to the apply list.
                If f.DayKey <> "" AndAlso f.Period > 0 AndAlso protectedSet.Contains(f.SlotKey) Then
                    res.Conflicts.Add(f)
                Else
                    res.ApplyGyogwa.Add(f)
                End If
            Next
        End If
        If gojeong IsNot Nothing Then
            For Each f As FixedCell In gojeong
                If f.DayKey <> "" AndAlso f.Period > 0 AndAlso protectedSet.Contains(f.SlotKey) Then
                    res.Conflicts.Add(f)
                Else
                    res.Apply고정.Add(f)
                End If
            Next
        End If
        Return res
    End Function
    Private Function DictGet(d As Dictionary(Of String, String), k As String) As String
        If d IsNot Nothing AndAlso d.ContainsKey(k) Then Return d(k)
        Return ""
    End Function
    Private Function StrCol(r As DataRow, col As String) As String
        Try
            ' A missing column or DBNull yields "", which IntCol turns into 0.
            If r.Table.Columns.Contains(col) AndAlso Not IsDBNull(r(col)) Then Return r(col).ToString()
        Catch
        End Try
        Return ""
    End Function
    Private Function IntCol(r As DataRow, col As String) As Integer
        Return DigitsOf(StrCol(r, col))
    End Function
    ''' <summary>
    ''' Only the first run of digits counts: "2-3" gives 2 and "abc" gives 0. A run too large for
    ''' Integer fails TryParse and also gives 0.
    ''' </summary>
    Private Function DigitsOf(s As String) As Integer
        If String.IsNullOrEmpty(s) Then Return 0
        Dim b As New StringBuilder()
        For Each c As Char In s
            If Char.IsDigit(c) Then
                b.Append(c)
            ElseIf b.Length > 0 Then
                Exit For
            End If
        Next
        Dim v As Integer = 0
        Integer.TryParse(b.ToString(), v)
        Return v
    End Function
End Module
