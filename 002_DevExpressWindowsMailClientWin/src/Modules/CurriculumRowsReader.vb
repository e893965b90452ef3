' Reads the stored curriculum JSON for one grade, term, course code and year and returns the cell
' arrays of its data rows. It always drops the first row object and any row with no content. Load
' scans by hand for the "rows" array and uses CurriculumGridJson to cut out each object and pull
' its "cells" array. Cell and MapFor let callers read named columns from the returned arrays
' through the same column map Load chose.
Imports FarPoint.Win.Spread

Namespace Modules

    Public Module CurriculumRowsReader

    Public Function Load(grade As Integer, hakki As String, curriCode As String, year As String) As List(Of String())
        Dim list As List(Of String()) = New List(Of String())()
        If String.IsNullOrEmpty(curriCode) Then Return list
        ' Cell lookups in this method use the column map picked by the code's category; MapFor
        ' makes the same choice for callers.
        Dim cmap As Dictionary(Of String, Integer) = If(CurriculumSeedBuilder.IsChangcheCode(curriCode), CurriculumSeedBuilder.CurriChangcheColMap, CurriculumSeedBuilder.CurriSubjectColMap)
        Dim raw As String = ""
        Try
            ' A database error is treated like missing data, and the method returns an empty list.
            raw = Data.EasyEduDb.Get교육과정2(grade, hakki, curriCode, year)
        Catch
        End Try
        If String.IsNullOrEmpty(raw) OrElse raw.Length < 10 Then Return list

        ' Only the first occurrence is used, and it matches only when there is no whitespace
        ' between the colon and the bracket.
        Dim anchor As String = """rows"":["
        Dim anchorIdx As Integer = raw.IndexOf(anchor)
        If anchorIdx < 0 Then Return list

        Dim pos As Integer = anchorIdx + anchor.Length
        Dim rawIdx As Integer = 0
        While pos < raw.Length
            While pos < raw.Length AndAlso (raw(pos) = " "c OrElse raw(pos) = ","c OrElse raw(pos) = vbCr(0) OrElse raw(pos) = vbLf(0) OrElse raw(pos) = vbTab(0))
                pos += 1
            End While
            If pos >= raw.Length Then Exit While
            If raw(pos) = "]"c Then Exit While
            ' Any character other than a separator, "]" or "{" ends the scan, returning the rows
            ' gathered so far.
            If raw(pos) <> "{"c Then Exit While

            Dim objEnd As Integer = CurriculumGridJson.FindMatchingBrace(raw, pos)
            If objEnd < 0 Then Exit While

            Dim objStr As String = raw.Substring(pos, objEnd - pos + 1)
            pos = objEnd + 1

            Dim cells As String() = CurriculumGridJson.ExtractJsonArray(objStr, "cells")
            ' rawIdx counts every object, including those without cells, so the object at index 0
            ' is always skipped.
            Dim idxSnapshot As Integer = rawIdx
            rawIdx += 1
            If idxSnapshot = 0 Then Continue While

            If cells Is Nothing OrElse cells.Length = 0 Then Continue While
            Dim hasData As Boolean = False
            ' A row is kept only when at least one of the "ju", "de" or "so" columns is non-blank
            ' after trimming.
            For Each k As String In {"ju", "de", "so"}
                If Cell(cells, cmap, k) <> "" Then hasData = True : Exit For
            Next
            If Not hasData Then Continue While

            list.Add(cells)
        End While
        Return list
    End Function

    ''' <summary>
    ''' Returns the trimmed cell, or "" when the key is missing, the index falls outside the array
    ''' or the cell is Nothing; a map of "ju" to 2 on a two-element array gives "".
    ''' </summary>
    Public Function Cell(cells As String(), colMap As Dictionary(Of String, Integer), key As String) As String
        If cells Is Nothing Then Return ""
        Dim idx As Integer = -1
        If colMap.TryGetValue(key, idx) AndAlso idx >= 0 AndAlso idx < cells.Length Then
            Return (If(cells(idx), "")).Trim()
        End If
        Return ""
    End Function

    Public Function MapFor(curriCode As String) As Dictionary(Of String, Integer)
        Return If(CurriculumSeedBuilder.IsChangcheCode(curriCode), CurriculumSeedBuilder.CurriChangcheColMap, CurriculumSeedBuilder.CurriSubjectColMap)
    End Function

End Module
End Namespace
