Namespace Modules.Hangsa

    ''' <summary>
    ''' 학교행사 학기 판정 관련 유틸리티
    ''' - JudgeHakki: 날짜 하나로 1학기/2학기 판정
    ''' - GetAffectedHakki: DataTable에서 영향받는 학기 Set 추출
    ''' </summary>
    Public Module HangsaHakkiHelper

        ''' <summary>
        ''' 날짜로 학기 판정 (단일 날짜).
        ''' 3월~8월 → "1학기", 9월~2월 → "2학기"
        ''' </summary>
        Public Function JudgeHakki(날짜 As DateTime) As String
            ' January and February count as 2학기, like September to December.
            Select Case 날짜.Month
                Case 3 To 8 : Return "1학기"
                Case Else : Return "2학기"
            End Select
        End Function

        ''' <summary>
        ''' DataTable에서 영향받는 학기를 HashSet으로 추출
        ''' </summary>
        Public Function GetAffectedHakki(dt As System.Data.DataTable) As HashSet(Of String)
            Dim result As New HashSet(Of String)()
            ' Returns an empty set for a null table or one without a 날짜 column.
            If dt Is Nothing OrElse Not dt.Columns.Contains("날짜") Then Return result

            For Each row As System.Data.DataRow In dt.Rows
                Dim 날짜_str As String = row("날짜").ToString().Trim()
                If 날짜_str = "" Then Continue For
                Dim 날짜 As DateTime
                ' Blank or unparsable dates are skipped, and parsing follows the current culture.
                ' The set holds at most 1학기 and 2학기.
                If Not DateTime.TryParse(날짜_str, 날짜) Then Continue For
                result.Add(JudgeHakki(날짜))
            Next

            Return result
        End Function

    End Module

End Namespace
