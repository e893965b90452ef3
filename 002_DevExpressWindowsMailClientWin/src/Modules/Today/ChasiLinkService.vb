' Looks up curriculum rows through EduApiClient.CurriGet and caches each table under a key of
' grade, term, subject code, publisher and year. It then matches a lesson's unit name, page and
' topic to one row and collects that row's web links. DeepLinksFor drives the chain LoadRows,
' FindRow, LinksOfRow and turns any exception into an empty list. The cache is shared module state
' guarded by _lock.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Today
Public Module ChasiLinkService

    ''' <summary>
    ''' Keys compare case-insensitively, so subject codes that differ only in letter case share one
    ''' entry.
    ''' </summary>
    Private ReadOnly _cache As New Dictionary(Of String, DataTable)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _lock As New Object()

    ''' <summary>
    ''' A blank publisher becomes "기본" and an empty year becomes AppSettings.gYear before the key is
    ''' built. The lock is not held during the network call. A failed fetch stores Nothing, so later
    ''' calls for that key return Nothing until ClearCache.
    ''' </summary>
    Public Function LoadRows(학년 As Integer, 학기 As String, 과목코드 As String, 출판사 As String, Optional 연도 As String = "") As DataTable
        Dim 출판 As String = If(String.IsNullOrWhiteSpace(출판사), "기본", 출판사.Trim())
        Dim 사용년도 As String = If(연도 = "", AppSettings.gYear, 연도)
        Dim key As String = CStr(학년) & "|" & 학기 & "|" & 과목코드 & "|" & 출판 & "|" & 사용년도

        SyncLock _lock
            If _cache.ContainsKey(key) Then Return _cache(key)
        End SyncLock

        Dim dt As DataTable = Nothing
        Try
            Dim r = EduApiClient.CurriGet(학년, 학기, 과목코드, 출판, 사용년도)
            If r IsNot Nothing Then dt = r.Item1
        Catch
        End Try

        SyncLock _lock
            _cache(key) = dt
        End SyncLock
        Return dt
    End Function

    Public Sub ClearCache()
        SyncLock _lock
            _cache.Clear()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Example: "Unit ‘A’ ～ B" becomes "unit'a'~b", because curly quotes and wide tildes are
    ''' unified, whitespace is removed and the text is lowercased.
    ''' </summary>
    Public Function Norm(s As String) As String
        If s Is Nothing Then Return ""
        Dim a As String = s.Replace("’", "'").Replace("‘", "'").Replace("～", "~").Replace("∼", "~")
        Return System.Text.RegularExpressions.Regex.Replace(a, "\s+", "").ToLowerInvariant()
    End Function

    ''' <summary>
    ''' Uses the first run of digits, so "pp. 12-13" gives "12". Text with no digits falls back to
    ''' Norm.
    ''' </summary>
    Public Function PageKey(s As String) As String
        Dim m = System.Text.RegularExpressions.Regex.Match(If(s, ""), "\d+")
        Return If(m.Success, m.Value, Norm(s))
    End Function

    ''' <summary>
    ''' Runs three passes in order and returns the first hit: "so" with page, then "so" with topic,
    ''' then "de" with page. A blank unit name or a missing column gives Nothing.
    ''' </summary>
    Public Function FindRow(rows As DataTable, 단원명 As String, 쪽수 As String, 학습주제 As String) As DataRow
        If rows Is Nothing OrElse rows.Rows.Count = 0 Then Return Nothing
        Dim dUnit As String = Norm(단원명)
        Dim dPage As String = PageKey(쪽수)
        Dim dTopic As String = Norm(학습주제)
        If dUnit = "" Then Return Nothing

        Dim hasSo As Boolean = rows.Columns.Contains("so")
        Dim hasDe As Boolean = rows.Columns.Contains("de")

        If dPage <> "" Then
            For Each r As DataRow In rows.Rows
                If hasSo AndAlso Norm(CellText(r, "so")) = dUnit AndAlso PageKey(CellText(r, "jok")) = dPage Then Return r
            Next
        End If
        If dTopic <> "" Then
            For Each r As DataRow In rows.Rows
                If hasSo AndAlso Norm(CellText(r, "so")) = dUnit AndAlso Norm(CellText(r, "ju")) = dTopic Then Return r
            Next
        End If
        If dPage <> "" Then
            For Each r As DataRow In rows.Rows
                If hasDe AndAlso Norm(CellText(r, "de")) = dUnit AndAlso PageKey(CellText(r, "jok")) = dPage Then Return r
            Next
        End If
        Return Nothing
    End Function

    Public Function LinksOfRow(r As DataRow) As List(Of TextbookLinks.LinkItem)
        Dim outList As New List(Of TextbookLinks.LinkItem)()
        If r Is Nothing Then Return outList
        ' The output keeps this column order. Values that are not http(s) and exact duplicate URLs
        ' are skipped.
        For Each col As String In New String() {"site", "site2", "site3", "site4"}
            Dim u As String = CellText(r, col).Trim()
            If u = "" OrElse Not (u.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse u.StartsWith("https://", StringComparison.OrdinalIgnoreCase)) Then Continue For
            If outList.Exists(Function(x) x.Url = u) Then Continue For
            outList.Add(New TextbookLinks.LinkItem() With {
                .Label = TextbookLinks.SiteLabelOf(u),
                .Url = u,
                .Kind = "deep",
                .Color = TextbookLinks.SiteColor(u)})
        Next
        Return outList
    End Function

    Public Function DeepLinksFor(학년 As Integer, 학기 As String, 과목코드 As String,
                                 출판사 As String, 단원명 As String, 쪽수 As String, 학습주제 As String) As List(Of TextbookLinks.LinkItem)
        Try
            If 학년 < 1 OrElse String.IsNullOrWhiteSpace(과목코드) OrElse String.IsNullOrWhiteSpace(학기) Then Return New List(Of TextbookLinks.LinkItem)()
            Dim rows As DataTable = LoadRows(학년, 학기, 과목코드.Trim(), 출판사, "")
            Return LinksOfRow(FindRow(rows, 단원명, 쪽수, 학습주제))
        Catch
            Return New List(Of TextbookLinks.LinkItem)()
        End Try
    End Function

    ''' <summary>
    ''' A missing column, a DBNull value or any read error all yield "".
    ''' </summary>
    Private Function CellText(r As DataRow, col As String) As String
        Try
            If r.Table.Columns.Contains(col) AndAlso r(col) IsNot DBNull.Value Then Return Convert.ToString(r(col))
        Catch
        End Try
        Return ""
    End Function

End Module
End Namespace
