' Decides whether today is in 1학기 or 2학기 from two dates read from the 학사일정 table, falling back to
' a month rule. 지금학기 calls 학사날짜 twice and uses 달로판정 when the dates don't settle it or a lookup
' throws.
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules.Haksa
Public Module HakkiNow

    ''' <summary> 오늘 날짜의 학기를 반환한다 ("1학기" / "2학기"). </summary>
    Public Function 지금학기() As String
        Try
            Dim 오늘 = Date.Today
            Dim s1 = 학사날짜("시업식", "1학기시작일")
            Dim s2 = 학사날짜("2학기시작일", "여름개학식")
            ' Before the first-term start date, today still counts as 2학기.
            If s1.HasValue AndAlso 오늘 < s1.Value.Date Then Return "2학기"
            If s2.HasValue AndAlso 오늘 >= s2.Value.Date Then Return "2학기"
            ' Both dates together decide; otherwise the month rule below applies.
            If s1.HasValue AndAlso s2.HasValue Then Return "1학기"
        Catch
        End Try
        Return 달로판정()
    End Function

    Private Function 달로판정() As String
        Dim m = Date.Today.Month
        ' May (5) gives 1학기, while February (2) or August (8) gives 2학기.
        Return If(m >= 3 AndAlso m <= 7, "1학기", "2학기")
    End Function

    Private Function 학사날짜(이름1 As String, 이름2 As String) As Date?
        Try
            Dim dt = EasyEduDb.Get학사일정(0)
            If dt Is Nothing OrElse Not dt.Columns.Contains("항목명") OrElse Not dt.Columns.Contains("날짜") Then Return Nothing
            ' 이름1 wins whenever its row has a parsable date, so 이름2 only acts as a fallback.
            For Each nm As String In {이름1, 이름2}
                If nm = "" Then Continue For
                For Each r As DataRow In dt.Rows
                    If IsDBNull(r("항목명")) Then Continue For
                    If CStr(r("항목명")).Trim() = nm Then
                        Dim ds = If(IsDBNull(r("날짜")), "", CStr(r("날짜")).Trim())
                        If ds <> "" Then
                            Dim d As Date
                            ' Dots become dashes so that dot-separated dates parse with the
                            ' current culture.
                            If Date.TryParse(ds.Replace(".", "-"), d) Then Return d
                        End If
                    End If
                Next
            Next
        Catch
        End Try
        ' Missing columns, no matching row, an unparsable date or any exception all yield Nothing.
        Return Nothing
    End Function

End Module
End Namespace
