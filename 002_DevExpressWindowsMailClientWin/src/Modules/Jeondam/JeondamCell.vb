' Splits timetable cell text into a subject and a grade-class key such as "2-3", then uses that
' split to find which subject a cell assigns to a given grade and class. Split handles three
' shapes: the key in parentheses, the key after a closing parenthesis, or the key glued to the
' subject. FindSubjectFor applies Split to each line of a multi-line cell and requires an exact
' key match. FindSubjectInJson finds quoted JSON string values that contain the key and passes
' each value to FindSubjectFor.
Namespace Modules.Jeondam
''' <summary>
''' 전담 시간표 셀 텍스트 파싱 유틸.
''' 셀 형식: "과목 학년-반" 또는 "과목(학년-반)"
''' </summary>
Public Module JeondamCell

    ''' <summary>
    ''' 셀 문자열을 과목과 학반으로 분리.
    ''' "국어2-3" → 과목="국어", 학반="2-3"
    ''' </summary>
    Public Sub Split(ByVal raw As String, ByRef 과목 As String, ByRef 학반 As String)
        과목 = If(raw, "").Trim()
        학반 = ""
        If String.IsNullOrEmpty(과목) Then Return
        ' Text ending in "학년" or "학년)" is kept whole as the subject with an empty class key.
        If 과목.EndsWith("학년)") OrElse 과목.EndsWith("학년") Then Return

        ' The parenthesis must come after at least one character; a leading "(" is handled by the
        ' digit scan instead.
        Dim pIdx = 과목.IndexOf("("c)
        If pIdx > 0 Then
            Dim closeIdx = 과목.IndexOf(")"c, pIdx + 1)
            Dim inside = If(closeIdx > pIdx, 과목.Substring(pIdx + 1, closeIdx - pIdx - 1), 과목.Substring(pIdx + 1)).Trim()
            ' "국어(2-3)" gives 과목 "국어" and 학반 "2-3"; the content must start with a digit and
            ' contain '-' after its first character.
            If inside.Length > 0 AndAlso Char.IsDigit(inside(0)) AndAlso inside.IndexOf("-"c) > 0 Then
                과목 = 과목.Substring(0, pIdx).Trim()
                학반 = inside
            ElseIf closeIdx > pIdx Then
                ' If the parenthesis holds no key, look after it: "음악(A)2-3" gives 과목 "음악(A)" and
                ' 학반 "2-3".
                Dim tail = 과목.Substring(closeIdx + 1).Trim()
                If tail.Length > 0 AndAlso Char.IsDigit(tail(0)) AndAlso tail.IndexOf("-"c) > 0 Then
                    학반 = tail
                    과목 = 과목.Substring(0, closeIdx + 1).Trim()
                End If
            End If
        Else
            Dim dIdx = -1
            For si = 0 To 과목.Length - 1
                If Char.IsDigit(과목(si)) Then dIdx = si : Exit For
            Next
            ' The first digit must follow some subject text: "국어2-3" splits at index 2, while
            ' "2-3" alone (digit at index 0) stays unsplit.
            If dIdx > 0 Then
                Dim tail = 과목.Substring(dIdx)
                If tail.IndexOf("-"c) > 0 Then
                    학반 = tail.Trim()
                    과목 = 과목.Substring(0, dIdx).Trim()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' 셀 텍스트의 각 줄 중 지정 학년-반에 해당하는 과목 반환.
    ''' </summary>
    Public Function FindSubjectFor(ByVal cellText As String, ByVal grade As Integer, ByVal ban As Integer) As String
        If String.IsNullOrEmpty(cellText) Then Return ""
        Dim key = grade & "-" & ban
        ' Splitting on LF and CR separately with empty entries removed also handles CRLF line
        ' endings.
        Dim lines = cellText.Split(New String() {vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
        For Each ln In lines
            Dim 과목 = "", 학반 = ""
            Split(ln, 과목, 학반)
            ' The substring search in the callers can hit "11-2" for key "1-2"; this exact
            ' comparison filters such hits out.
            If 학반 = key AndAlso 과목 <> "" Then Return 과목
        Next
        Return ""
    End Function

    ''' <summary>
    ''' JSON 문자열에서 특정 학년-반에 해당하는 과목 추출.
    ''' 학년-반 문자열을 포함하는 따옴표 사이 셀 값을 찾아 분리한다.
    ''' </summary>
    Public Function FindSubjectInJson(ByVal json As String, ByVal grade As Integer, ByVal ban As Integer) As String
        If String.IsNullOrEmpty(json) Then Return ""
        Dim key = grade & "-" & ban
        Dim searchFrom = 0
        Do
            Dim idx = json.IndexOf(key, searchFrom, StringComparison.Ordinal)
            If idx < 0 Then Exit Do
            Dim start = idx
            ' Walk back to the opening quote of the JSON string that holds the match, or to the
            ' start of the text.
            While start > 0 AndAlso json(start - 1) <> """"c
                start -= 1
            End While
            Dim [end] = idx
            While [end] < json.Length AndAlso json([end]) <> """"c
                [end] += 1
            End While
            If start >= 0 AndAlso [end] <= json.Length AndAlso [end] > start Then
                ' Escaped "\n" sequences inside the JSON value become real line feeds so
                ' FindSubjectFor can split lines.
                Dim cell = json.Substring(start, [end] - start).Replace("\n", vbLf)
                Dim 과목 = FindSubjectFor(cell, grade, ban)
                If 과목 <> "" Then Return 과목
            End If
            ' Continue after this hit so later cells can still be tried if this one gave no
            ' subject.
            searchFrom = idx + key.Length
        Loop
        Return ""
    End Function

End Module
End Namespace
