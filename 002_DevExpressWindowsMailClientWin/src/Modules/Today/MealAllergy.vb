' Parses school meal menu text into items carrying allergen numbers 1 to 19, and names those
' numbers. SplitMealItems cuts the menu into items, ParseAllergens strips each item's trailing
' number group, and CleanMenuName tidies the rest. The user's watched numbers are kept as a comma
' list under the current-user registry, and IntersectAllergens compares the two sets.
Namespace Modules.Today
Public Module MealAllergy
    Private Const 레지경로 As String = "Software\LanlenixInfo\LanlenixTogether"
    Private Const 레지키 As String = "MealAllergyWatch"
    ''' <summary>
    ''' Index 0 is empty so that allergen number n maps straight to element n.
    ''' </summary>
    Public ReadOnly 알레르기명칭() As String = {
        "", "난류", "우유", "메밀", "땅콩", "대두", "밀", "고등어",
        "게", "새우", "돼지고기", "복숭아", "토마토", "아황산류",
        "호두", "닭고기", "쇠고기", "오징어", "조개류", "잣"}

    ''' <summary>
    ''' Matches a trailing group of one- or two-digit numbers joined by dots. The group counts only
    ''' inside parentheses or with a dot, so "Bread 12" yields nothing, while "Rice cake 1.5."
    ''' yields 1 and 5 with the name "Rice cake". One number outside 1 to 19 discards the whole
    ''' group, and cleanName then stays the trimmed item.
    ''' </summary>
    Public Function ParseAllergens(item As String, ByRef cleanName As String) As List(Of Integer)
        Dim nums As New List(Of Integer)
        cleanName = ""
        If item Is Nothing Then Return nums
        cleanName = item.Trim()
        If cleanName = "" Then Return nums

        Dim m = System.Text.RegularExpressions.Regex.Match(
            cleanName, "(\()?\s*(\d{1,2}(?:\s*\.\s*\d{1,2})*)\s*(\.)?\s*(\))?\s*$")
        If Not m.Success Then Return nums

        Dim 괄호 As Boolean = (m.Groups(1).Value = "(") OrElse (m.Groups(4).Value = ")")
        Dim 그룹 As String = m.Groups(2).Value
        Dim 소수점 As Boolean = 그룹.Contains(".") OrElse (m.Groups(3).Value = ".")
        If Not (괄호 OrElse 소수점) Then Return nums

        Dim tmp As New List(Of Integer)
        For Each t As String In 그룹.Split("."c)
            Dim n As Integer = 0
            If Not Integer.TryParse(t.Trim(), n) Then Return nums
            If n < 1 OrElse n > 19 Then Return nums
            If Not tmp.Contains(n) Then tmp.Add(n)
        Next
        If tmp.Count = 0 Then Return nums

        ' Cuts off the number group and any leftover "(" or "," before it. An empty remainder
        ' falls back to the full item.
        cleanName = cleanName.Substring(0, m.Index).Trim().TrimEnd("("c, ","c).Trim()
        If cleanName = "" Then cleanName = item.Trim()
        nums.AddRange(tmp)
        Return nums
    End Function

    Public Function SplitMealItems(menuText As String) As List(Of String)
        Dim nums As New List(Of String)
        If menuText Is Nothing Then Return nums
        Dim t As String = System.Text.RegularExpressions.Regex.Replace(
            menuText, "<br\s*/?>", vbLf, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' "<br>" tags, line breaks, " / " and every comma all split items.
        t = t.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(" / ", vbLf).Replace(",", vbLf)
        For Each s As String In t.Split(ChrW(10))
            Dim stripped As String = s.Trim()
            If stripped = "" Then Continue For
            ' Footnote lines starting with "*" that mention 표시, 알레르기 or 원산지 are dropped.
            If stripped.StartsWith("*") AndAlso
               (stripped.Contains("표시") OrElse stripped.Contains("알레르기") OrElse stripped.Contains("원산지")) Then Continue For
            nums.Add(stripped)
        Next
        Return nums
    End Function

    Public Function CleanMenuName(s As String) As String
        If s Is Nothing Then Return ""
        Return s.Trim().TrimStart("*"c).TrimEnd("*"c, "-"c).Trim()
    End Function

    Public Function AllergenNamesText(nums As IEnumerable(Of Integer)) As String
        Dim sb As New System.Text.StringBuilder()
        For Each n In nums
            If n >= 1 AndAlso n <= 19 Then
                If sb.Length > 0 Then sb.Append("·")
                sb.Append(알레르기명칭(n))
            End If
        Next
        Return sb.ToString()
    End Function

    Public Function GetWatchAllergens() As List(Of Integer)
        Dim nums As New List(Of Integer)
        Try
            ' A missing value reads as "" and gives an empty list. Invalid, out-of-range and
            ' repeated entries are skipped, and the rest are sorted.
            Dim raw As String = Convert.ToString(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\" & 레지경로, 레지키, ""))
            If String.IsNullOrEmpty(raw) Then Return nums
            For Each t As String In raw.Split(","c)
                Dim n As Integer = 0
                If Integer.TryParse(t.Trim(), n) AndAlso n >= 1 AndAlso n <= 19 AndAlso Not nums.Contains(n) Then nums.Add(n)
            Next
            nums.Sort()
        Catch
        End Try
        Return nums
    End Function

    Public Sub SaveWatchAllergens(nums As IEnumerable(Of Integer))
        Try
            Dim 문자모음 As New List(Of String)
            For Each n In nums
                If n >= 1 AndAlso n <= 19 Then 문자모음.Add(n.ToString())
            Next
            Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\" & 레지경로, 레지키, String.Join(",", 문자모음))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns each number of a that also occurs in b, once each, sorted ascending. Nothing on
    ''' either side gives an empty list.
    ''' </summary>
    Public Function IntersectAllergens(a As IEnumerable(Of Integer), b As IEnumerable(Of Integer)) As List(Of Integer)
        Dim result As New List(Of Integer)
        If a Is Nothing OrElse b Is Nothing Then Return result
        Dim 집합 As New HashSet(Of Integer)(b)
        For Each x As Integer In a
            If 집합.Contains(x) AndAlso Not result.Contains(x) Then result.Add(x)
        Next
        result.Sort()
        Return result
    End Function

End Module
End Namespace
