' Loads rows through Services.EduApiClient.BigyoLoad for the configured city, school and year, and
' turns each returned dictionary into a BigyoRow. Find겹침 then compares a candidate event's date,
' grades and period range against those rows and returns readable conflict messages. NormDate is
' applied to both stored and candidate dates, so matching is done on the same 8-digit string.
' ParseNum and BanInt turn loose text into numbers. Load서버비교과 produces the list that Find겹침 takes,
' and a Nothing list simply yields no conflicts.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text

Namespace Modules
    Public Module BigyoOverlapGuard

        ''' <summary>
        ''' After loading, StartP 0 means no period was given, and EndP is never below StartP.
        ''' </summary>
        Public Class BigyoRow
            Public DateYmd As String
            Public Grade As Integer
            Public Ban As Integer       ' 0=전반 / 1,2,...=해당 반
            Public StartP As Integer
            Public EndP As Integer
            Public EventName As String
            Public Damdang As String
        End Class

        ''' <summary>
        ''' Returns Nothing when the client returns Nothing or any exception occurs, but returns an
        ''' empty list when every row is filtered out.
        ''' </summary>
        Public Function Load서버비교과() As List(Of BigyoRow)
            Try
                Dim s As String = (If(AppSettings.gSchool, "")).Trim()
                ' Appends "초등학교" unless the name is empty or already ends with it.
                If s <> "" AndAlso Not s.EndsWith("초등학교") Then s &= "초등학교"
                Dim raw = Services.EduApiClient.BigyoLoad(AppSettings.gCity, s, AppSettings.gYear)
                If raw Is Nothing Then Return Nothing
                Dim list As New List(Of BigyoRow)
                For Each d In raw
                    Dim r As New BigyoRow()
                    r.DateYmd = NormDate(GetV(d, "x2"))
                    r.Grade = ParseNum(GetV(d, "x4"))
                    r.Ban = BanInt(GetV(d, "x5"))
                    r.EventName = GetV(d, "x6")
                    r.StartP = ParseNum(GetV(d, "x7"))
                    r.EndP = ParseNum(GetV(d, "x8"))
                    ' A reversed range collapses to its start period, so 5..3 becomes 5..5.
                    If r.EndP < r.StartP Then r.EndP = r.StartP
                    r.Damdang = GetV(d, "x15")
                    ' Rows are dropped when the date has fewer than 8 digits or the grade is
                    ' outside 1 to 6.
                    If r.DateYmd = "" OrElse r.Grade < 1 OrElse r.Grade > 6 Then Continue For
                    list.Add(r)
                Next
                Return list
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>날짜·학년(들)·교시구간·행사명 → 겹침 목록(없으면 빈 리스트).</summary>
        Public Function Find겹침(bigyo As List(Of BigyoRow), dateText As String,
                                 grades As IEnumerable(Of Integer),
                                 startP As Integer, endP As Integer, eventName As String) As List(Of String)
            Dim res As New List(Of String)()
            If bigyo Is Nothing OrElse bigyo.Count = 0 Then Return res
            Dim ymd As String = NormDate(dateText)
            If ymd = "" Then Return res
            ' Same clamp as in loading, so both sides use closed ranges with start ≤ end.
            If endP < startP Then endP = startP
            For Each g In grades
                For Each r In bigyo
                    ' Each requested grade is checked against every row, and only an exact
                    ' normalized date and grade match counts.
                    If r.DateYmd <> ymd OrElse r.Grade <> g Then Continue For
                    ' 교시 없이 넣는 행사는 같은 날 겹침으로 본다
                    Dim notAfternoon As Boolean
                    Dim timeNote As String = ""
                    ' Period 0 on either side means a whole-day entry, so any same-day row
                    ' conflicts and the message gets a note.
                    If startP = 0 OrElse r.StartP = 0 Then
                        notAfternoon = True
                        timeNote = " (교시 없음·같은 날)"
                    Else
                        ' Closed-interval overlap: 2~3 vs 3~4 overlaps because 2≤4 and 3≤3, while
                        ' 2~3 vs 4~5 does not because 4≤3 fails.
                        notAfternoon = (startP <= r.EndP) AndAlso (r.StartP <= endP)
                    End If
                    If Not notAfternoon Then Continue For
                    Dim banTxt As String = If(r.Ban <= 0, "전반", r.Ban & "반")
                    ' A range suffix is added only when EndP exceeds StartP, so 3..3 gives " 3교시"
                    ' and 3..5 gives " 3~5교시".
                    Dim pTxt As String = If(r.StartP <= 0, "",
                                            " " & r.StartP & If(r.EndP > r.StartP, "~" & r.EndP, "") & "교시")
                    Dim msg As String = FmtDate(ymd) & " '" & eventName & "' ↔ " & g & "학년 " & banTxt & pTxt &
                                        " 비교과 '" & r.EventName & "'" &
                                        If(r.Damdang <> "", "(" & r.Damdang & ")", "") & timeNote
                    ' Identical messages, for example from duplicate server rows, are listed once.
                    If Not res.Contains(msg) Then res.Add(msg)
                Next
            Next
            Return res
        End Function

        ''' <summary>
        ''' Expects yyyyMMdd and returns anything else unchanged; "20240305" becomes "3.5" because
        ''' the integer parse drops leading zeros.
        ''' </summary>
        Private Function FmtDate(ymd As String) As String
            If ymd Is Nothing OrElse ymd.Length <> 8 Then Return ymd
            Dim m, d As Integer
            Integer.TryParse(ymd.Substring(4, 2), m)
            Integer.TryParse(ymd.Substring(6, 2), d)
            Return m & "." & d
        End Function

        Private Function GetV(d As Dictionary(Of String, String), key As String) As String
            ' A null dictionary, a missing key or a null value gives ""; otherwise the value is
            ' trimmed.
            If d IsNot Nothing AndAlso d.ContainsKey(key) AndAlso d(key) IsNot Nothing Then Return d(key).Trim()
            Return ""
        End Function

        ''' <summary>
        ''' Collects every digit and keeps the first 8, so "2024-03-05" gives "20240305", but
        ''' "2024.3.5" has only 6 digits and gives "".
        ''' </summary>
        Public Function NormDate(txt As String) As String
            If txt Is Nothing Then Return ""
            Dim sb As New StringBuilder()
            For Each ch In txt
                If Char.IsDigit(ch) Then sb.Append(ch)
            Next
            Dim t As String = sb.ToString()
            If t.Length >= 8 Then Return t.Substring(0, 8)
            Return ""
        End Function

        ''' <summary>
        ''' Reads only leading digits, so "3교시" gives 3 and "교시3" gives 0; an overflowing number
        ''' also gives 0.
        ''' </summary>
        Public Function ParseNum(txt As String) As Integer
            If String.IsNullOrEmpty(txt) Then Return 0
            Dim sb As New StringBuilder()
            For Each ch In txt
                If Char.IsDigit(ch) Then sb.Append(ch) Else Exit For
            Next
            Dim v As Integer
            If sb.Length > 0 AndAlso Integer.TryParse(sb.ToString(), v) Then Return v
            Return 0
        End Function

        Private Function BanInt(txt As String) As Integer
            If txt Is Nothing Then Return 0
            ' Any text containing "전" maps to 0, the same value a whole-class row carries.
            If txt.Contains("전") Then Return 0
            Return ParseNum(txt)
        End Function

    End Module
End Namespace
