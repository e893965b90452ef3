' Converts a FarPoint Spread SheetView to a small JSON text and back, using hand-written string
' scanning instead of a JSON library. SheetToJson writes colCount, rowCount and a "rows" array in
' which each row object has a seq number and a "cells" array of escaped strings. ApplyJsonToSheet
' and CountRows walk that "rows" array by finding each row object's end with FindMatchingBrace,
' and ApplyJsonToSheet decodes each row's cells with ExtractJsonArray. The readers expect the
' exact spacing SheetToJson emits, such as "rows":[ with no whitespace inside the marker.
Imports System.Text
Imports FarPoint.Win.Spread

Namespace Modules
Friend Module CurriculumGridJson

    ' SheetView → JSON 문자열
    Public Function SheetToJson(s As SheetView,
                                Optional startRow As Integer = 0,
                                Optional endRow As Integer = -1) As String
        If s Is Nothing Then Return "{}"
        ' A negative endRow means "to the last row"; a larger one is clamped, e.g. RowCount 10 and
        ' endRow 20 give last = 9.
        Dim last As Integer = If(endRow >= 0, Math.Min(endRow, s.RowCount - 1), s.RowCount - 1)

        Dim sb As New StringBuilder()
        sb.Append("{""colCount"":")
        sb.Append(s.ColumnCount)
        sb.Append(",""rowCount"":")
        ' rowCount is the whole sheet's RowCount, not the number of row objects written; CountRows
        ' counts the objects instead.
        sb.Append(s.RowCount)
        sb.Append(",""rows"":[")

        ' 내용이 있는 마지막 행 찾기
        Dim lastContentRow As Integer = Math.Max(0, startRow) - 1
        ' Finds the last row from startRow to last that has any non-blank cell, so trailing blank
        ' rows are dropped. lastContentRow starts one before startRow, so with no content the
        ' output loop runs zero times and "rows" stays empty. E.g. startRow 2 with content only in
        ' row 5 writes rows 2 through 5, blank rows 3 and 4 included.
        For r As Integer = Math.Max(0, startRow) To last
            For c As Integer = 0 To s.ColumnCount - 1
                If Not String.IsNullOrWhiteSpace(SafeGet(s, r, c)) Then
                    lastContentRow = r
                    Exit For
                End If
            Next
        Next

        ' seq counts the emitted rows from 1, not sheet indexes; ApplyJsonToSheet ignores it and
        ' places rows by their order.
        Dim seq As Integer = 1
        Dim first As Boolean = True

        For r As Integer = Math.Max(0, startRow) To lastContentRow
            If Not first Then sb.Append(",")
            first = False
            sb.Append("{""seq"":")
            sb.Append(seq)
            sb.Append(",""cells"":[")
            For c As Integer = 0 To s.ColumnCount - 1
                If c > 0 Then sb.Append(",")
                Dim v As String = SafeGet(s, r, c)
                sb.Append("""")
                ' The backslash is replaced first, otherwise the backslashes added for quotes and
                ' control characters would be doubled. These five escapes are the ones
                ' ExtractJsonArray decodes back.
                sb.Append(v.Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace(vbTab, "\t"))
                sb.Append("""")
            Next
            sb.Append("]}")
            seq += 1
        Next
        sb.Append("]}")

        Return sb.ToString()
    End Function


    ' JSON → SheetView
    Public Sub ApplyJsonToSheet(s As SheetView,
                                json As String,
                                Optional startRow As Integer = 0,
                                Optional skipRows As HashSet(Of Integer) = Nothing,
                                Optional clearFirst As Boolean = False)
        ' With no sheet or no text nothing happens, not even the clearFirst pass.
        If s Is Nothing OrElse String.IsNullOrEmpty(json) Then Return

        ' Sheet rows listed here are never written; each listed index pushes the next row object
        ' one row further down.
        Dim _skipRows As HashSet(Of Integer) = If(skipRows, New HashSet(Of Integer)())

        ' Clears values from startRow to the end of the sheet in every column, before the text is
        ' checked for a "rows" marker.
        If clearFirst Then
            For r As Integer = Math.Max(0, startRow) To s.RowCount - 1
                For c As Integer = 0 To s.ColumnCount - 1
                    If s.Cells(r, c).Value IsNot Nothing Then
                        s.Cells(r, c).Value = Nothing
                    End If
                Next
            Next
        End If

        ' 직접 파싱 (System.Web.Script.Serialization.JavaScriptSerializer 또는 Json.NET 없이)
        ' "rows":[ ... ] 부분 추출 후 파싱
        Dim rowsMarker As String = """rows"":["
        Dim rowsIdx As Integer = json.IndexOf(rowsMarker)
        If rowsIdx < 0 Then Return
        ' pos now points just past the opening bracket of the rows array.
        rowsIdx += rowsMarker.Length

        ' 행 단위로 수동 분리
        Dim pos As Integer = rowsIdx
        Dim targetRow As Integer = Math.Max(0, startRow)
        While pos < json.Length
            ' '{' 찾기
            While pos < json.Length AndAlso (json(pos) = " "c OrElse json(pos) = ","c OrElse json(pos) = vbCr(0) OrElse json(pos) = vbLf(0) OrElse json(pos) = vbTab(0))
                pos += 1
            End While
            If pos >= json.Length Then Exit While
            If json(pos) = "]"c Then Exit While
            If json(pos) <> "{"c Then Exit While

            ' 매칭되는 '}' 찾기
            Dim braceEnd As Integer = FindMatchingBrace(json, pos)
            ' An unbalanced object ends parsing; rows already written stay in the sheet.
            If braceEnd < 0 Then Exit While
            Dim rowJson As String = json.Substring(pos, braceEnd - pos + 1)
            pos = braceEnd + 1

            ' skipRows에 있는 행은 targetRow만 증가
            While _skipRows.Contains(targetRow)
                targetRow += 1
            End While

            ' 셀 배열 추출
            Dim cellsArr As String() = ExtractJsonArray(rowJson, "cells")
            ' A row object without cells still uses up its target row, leaving that row unchanged.
            If cellsArr Is Nothing OrElse cellsArr.Length = 0 Then
                targetRow += 1
                Continue While
            End If

            ' 행 추가
            If targetRow >= s.RowCount Then
                ' Grows the sheet just enough, e.g. RowCount 5 and targetRow 7 adds 3 rows at
                ' index 5.
                s.AddRows(s.RowCount, (targetRow - s.RowCount + 1))
            End If

            For c As Integer = 0 To cellsArr.Length - 1
                ' Cells beyond the sheet's ColumnCount are dropped.
                If c >= s.ColumnCount Then Exit For
                Dim v As String = cellsArr(c)
                ' Empty strings are not written, so unless clearFirst was set an empty cell keeps
                ' its previous value.
                If Not String.IsNullOrEmpty(v) Then
                    s.Cells(targetRow, c).Value = v
                End If
            Next
            targetRow += 1
        End While
    End Sub

    ''' <summary>
    ''' Out-of-range indexes and Nothing values both yield "", letting callers treat every cell as a
    ''' string.
    ''' </summary>
    Public Function SafeGet(s As SheetView, row As Integer, col As Integer) As String
        If row < 0 OrElse row >= s.RowCount OrElse col < 0 OrElse col >= s.ColumnCount Then Return ""
        Dim v = s.Cells(row, col).Value
        Return If(v Is Nothing, "", v.ToString())
    End Function

    ''' <summary>
    ''' Uses the same scan as ApplyJsonToSheet but only counts row objects, including ones that
    ''' ApplyJsonToSheet would leave unwritten; it returns 0 when the text is empty or has no
    ''' marker.
    ''' </summary>
    Public Function CountRows(json As String) As Integer
        If String.IsNullOrEmpty(json) Then Return 0
        Dim rowsMarker As String = """rows"":["
        Dim rowsIdx As Integer = json.IndexOf(rowsMarker)
        If rowsIdx < 0 Then Return 0
        rowsIdx += rowsMarker.Length
        Dim count As Integer = 0
        Dim pos As Integer = rowsIdx
        While pos < json.Length
            While pos < json.Length AndAlso (json(pos) = " "c OrElse json(pos) = ","c OrElse json(pos) = vbCr(0) OrElse json(pos) = vbLf(0) OrElse json(pos) = vbTab(0))
                pos += 1
            End While
            If pos >= json.Length Then Exit While
            If json(pos) = "]"c Then Exit While
            If json(pos) <> "{"c Then Exit While
            Dim braceEnd As Integer = FindMatchingBrace(json, pos)
            If braceEnd < 0 Then Exit While
            count += 1
            pos = braceEnd + 1
        End While
        Return count
    End Function

    ''' <summary>시작 중괄호에 매칭되는 닫는 중괄호의 인덱스를 찾는다</summary>
    Public Function FindMatchingBrace(json As String, start As Integer) As Integer
        ' depth rises on each opening brace and falls on each closing one; braces inside quoted
        ' strings are ignored. start is expected to point at an opening brace, and -1 means no
        ' balancing brace was found.
        Dim depth As Integer = 0
        Dim inStr As Boolean = False
        For i As Integer = start To json.Length - 1
            Dim ch As Char = json(i)
            If inStr Then
                If ch = "\"c AndAlso i + 1 < json.Length Then
                    ' Jumps over the character after a backslash so an escaped quote does not end
                    ' the string.
                    i += 1 ' skip escaped char
                ElseIf ch = """"c Then
                    inStr = False
                End If
            Else
                Select Case ch
                    Case """"c : inStr = True
                    Case "{"c : depth += 1
                    Case "}"c
                        depth -= 1
                        If depth = 0 Then Return i
                End Select
            End If
        Next
        Return -1
    End Function

    ''' <summary>JSON 문자열에서 key에 대한 문자열 배열을 추출</summary>
    Public Function ExtractJsonArray(json As String, key As String) As String()
        ' The marker must match exactly, with no whitespace around the colon, and the first match
        ' anywhere in json is used; Nothing means the key was not found.
        Dim marker As String = """" & key & """:["
        Dim idx As Integer = json.IndexOf(marker)
        If idx < 0 Then Return Nothing
        ' idx now points at the array's opening bracket.
        idx += (marker.Length - 1) ' '[' 위치로 이동

        ' 매칭되는 ']' 찾기
        Dim depth As Integer = 0
        Dim arrEnd As Integer = idx
        Dim inStr As Boolean = False
        ' Finds the bracket that closes the array, tracking nesting depth and skipping brackets
        ' inside strings the same way FindMatchingBrace does for braces.
        For i As Integer = idx To json.Length - 1
            Dim ch As Char = json(i)
            If inStr Then
                If ch = "\"c AndAlso i + 1 < json.Length Then
                    i += 1
                ElseIf ch = """"c Then
                    inStr = False
                End If
            Else
                Select Case ch
                    Case """"c : inStr = True
                    Case "["c : depth += 1
                    Case "]"c
                        depth -= 1
                        If depth = 0 Then
                            arrEnd = i
                            Exit For
                        End If
                End Select
            End If
        Next

        Dim inner As String = json.Substring(idx + 1, arrEnd - idx - 1)
        Dim items As New List(Of String)
        Dim k As Integer = 0
        While k < inner.Length
            ' Only spaces and commas are skipped between items.
            While k < inner.Length AndAlso (inner(k) = " "c OrElse inner(k) = ","c)
                k += 1
            End While
            If k >= inner.Length Then Exit While
            If inner(k) = """"c Then
                k += 1 ' skip open quote
                Dim sb As New StringBuilder()
                While k < inner.Length
                    If inner(k) = "\"c AndAlso k + 1 < inner.Length Then
                        Dim esc As Char = inner(k + 1)
                        Select Case esc
                            Case """"c : sb.Append(""""c)
                            Case "\"c : sb.Append("\"c)
                            Case "n"c : sb.Append(vbLf)
                            Case "r"c : sb.Append(vbCr)
                            Case "t"c : sb.Append(vbTab)
                            Case Else : sb.Append("\"c) : sb.Append(esc)
                        End Select
                        k += 2
                    ElseIf inner(k) = """"c Then
                        k += 1 ' skip close quote
                        Exit While
                    Else
                        sb.Append(inner(k))
                        k += 1
                    End If
                End While
                items.Add(sb.ToString())
            Else
                ' null 또는 숫자 등
                Dim vEnd As Integer = k
                ' An unquoted token runs to the next comma and is trimmed; the literal null
                ' becomes "", so [1, null] yields "1" and "".
                While vEnd < inner.Length AndAlso inner(vEnd) <> ","c
                    vEnd += 1
                End While
                Dim tok As String = inner.Substring(k, vEnd - k).Trim()
                items.Add(If(tok = "null", "", tok))
                k = vEnd
            End If
        End While

        Return items.ToArray()
    End Function

End Module
End Namespace
