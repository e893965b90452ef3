Namespace Modules
''' <summary>
''' Gathers the alerts shown on the home screen for one grade and class, and works out which
''' subjects have the wrong number of hours.
''' </summary>
Public Module HomeAlerts
    ''' <summary>
    ''' One home alert entry. 갈래 groups the entry, 개수 holds its count, and 상세 is filled only for the
    ''' 행사비교과 entry, which is also the only one that sets 급함.
    ''' </summary>
    Public Class 알림
        Public Property 갈래 As String = ""
        Public Property 글 As String = ""
        Public Property 개수 As Integer = 0
        Public Property 급함 As Boolean = False
        Public Property 상세 As String = ""
    End Class

    ''' <summary>학년·반의 「홈에 띄울 것」을 모은다.</summary>
    Public Function 모으기(학년 As Integer, 반 As Integer, 연도 As String) As List(Of 알림)
        ' Each check below runs in its own Try with an empty Catch. A failing check drops only its
        ' own entry, and the other entries are still returned.
        Dim 모음 As New List(Of 알림)
        '1) 겹침점검
        Try
            Dim 결과 = Modules.Hangsa.OverlapGuard.전수점검(학년)
            ' Only results with a non-null 걸림 are counted. For example, three "겹침" results and one
            ' "수업없는날" result produce two entries, and both entries use 갈래 "겹침".
            Dim 겹침수 = 결과.Where(Function(r) r.걸림 IsNot Nothing AndAlso r.걸림.갈래 = "겹침").Count()
            Dim 없는날 = 결과.Where(Function(r) r.걸림 IsNot Nothing AndAlso r.걸림.갈래 = "수업없는날").Count()
            If 겹침수 > 0 Then 모음.Add(New 알림 With {.갈래 = "겹침", .개수 = 겹침수, .글 = $"겹침 {겹침수}곳"})
            If 없는날 > 0 Then 모음.Add(New 알림 With {.갈래 = "겹침", .개수 = 없는날, .글 = $"수업 없는 날에 넣은 것 {없는날}건"})
        Catch
        End Try
        '1-2) 행사·비교과 - 같은 시간에 둘 다 있을 수 없습니다
        Try
            Dim 묶음 As List(Of Modules.Hangsa.HangsaBigyoConflict.겹침) =
                Modules.Hangsa.HangsaBigyoConflict.검사(학년, 반)
            ' The check is logged every time, including when nothing was found, and the log text
            ' depends on whether any conflicts exist.
            Modules.Hangsa.HangsaBigyoConflict.로그("홈", 학년, 반, 묶음,
                If(묶음.Count > 0, "알림줄 표시", "없음"))
            ' Insert at index 0 places this urgent entry ahead of the overlap entries that were
            ' already added.
            If 묶음.Count > 0 Then
                모음.Insert(0, New 알림 With {.갈래 = "행사비교과", .개수 = 묶음.Count, .급함 = True,
                    .글 = Modules.Hangsa.HangsaBigyoConflict.짧은글(묶음) & " — 같은 시간에 둘 다 있을 수 없습니다",
                    .상세 = Modules.Hangsa.HangsaBigyoConflict.안내문(묶음, 15)})
            End If
        Catch
        End Try
        '2) 기본약속 미설정
        Try
            ' Setting the environment variable to "1" forces this alert and skips the settings
            ' lookup.
            Dim 가짜 = Environment.GetEnvironmentVariable("EASYEDU_YAKSOKBANNER") = "1"
            Dim 없음 As Boolean = 가짜
            If Not 없음 AndAlso AppSettings.gTeacherType = "담임" AndAlso 학년 >= 1 AndAlso 학년 <= 6 Then
                Dim 합의 = Services.GradeAgreement.LoadNow()
                없음 = (합의 IsNot Nothing AndAlso (Not 합의.ContainsKey("창체분리") OrElse 합의("창체분리") = ""))
            End If
            If 없음 Then
                모음.Add(New 알림 With {.갈래 = "약속", .개수 = 1, .글 = "시간배당 기본설정이 아직 없습니다"})
            End If
        Catch
        End Try
        '3) 시수 어긋난 과목
        Try
            Dim 어긋난과목 = 시수어긋난과목(학년, 반, 연도)
            If 어긋난과목.Count > 0 Then
                모음.Add(New 알림 With {.갈래 = "시수", .개수 = 어긋난과목.Count,
                    .글 = $"시수 안 맞는 과목 {어긋난과목.Count}개 ({String.Join(" ", 어긋난과목.Take(4))}{If(어긋난과목.Count > 4, " …", "")})"})
            End If
        Catch
        End Try
        Return 모음
    End Function

    ''' <summary>시수조정표에 넣어 둔 과목 시수에 실제 분배가 어긋난 과목.
    ''' 조정표가 비어 있으면 빈 목록(홈에서 알림 안 띄움).</summary>
    Public Function 시수어긋난과목(학년 As Integer, 반 As Integer, 연도 As String) As List(Of String)
        Dim 결과 As New List(Of String)
        Try
            ' Odd grades use "홀수학년". Every other value, including 0, uses "짝수학년". Only rows whose
            ' 학기구분 matches are counted.
            Dim 이학년학기 = If(학년 Mod 2 = 1, "홀수학년", "짝수학년")
            '조정표의 편성시수를 약자별로 더한다.
            Dim 목표 As New Dictionary(Of String, Integer)
            Dim 조정표 = Data.EasyEduDb.Get시수조정(학년, 연도)
            If 조정표 Is Nothing OrElse 조정표.Rows.Count = 0 Then Return 결과
            For Each 조정행 As DataRow In 조정표.Rows
                If Convert.ToString(조정행("학기구분")).Trim() <> 이학년학기 Then Continue For
                Dim 교과명 = CStr(조정행("교과명")).Trim()
                Dim 교과약자 = 약자(교과명)
                If 교과약자 = "" Then Continue For
                Dim 목표값 As Integer = 0
                Integer.TryParse(Convert.ToString(조정행("편성시수")).Trim(), 목표값) '숫자로 못 바뀌는 칸은 여기서 빠진다
                ' A failed TryParse leaves 목표값 at 0, so such rows are skipped here, along with
                ' negative values.
                If 목표값 <= 0 Then Continue For
                ' Rows that share an abbreviation are summed. For example, "통합" at 30 and "통합교과"
                ' at 40 both map to "통" and give a target of 70.
                If 목표.ContainsKey(교과약자) Then
                    목표(교과약자) += 목표값
                Else
                    목표(교과약자) = 목표값
                End If
            Next
            If 목표.Count = 0 Then Return 결과

            '실제로 분배된 과목 시수 (비어 있으면 빈 목록)
            Dim 실제 = 실제시수(학년, 반, 연도)
            ' When nothing has been distributed yet, no subjects are reported, so the home screen
            ' does not flag every subject.
            If 실제.Count = 0 Then Return 결과

            For Each 짝 In 목표
                Dim 있는값 As Integer = If(실제.ContainsKey(짝.Key), 실제(짝.Key), 0)
                ' A subject missing from 실제 counts as 0. For a target of 70, an actual of 68 gives
                ' "통-2" and an actual of 72 gives "통+2". The minus sign comes from the number
                ' itself.
                Dim 차이 = 있는값 - 짝.Value
                If 차이 <> 0 Then 결과.Add(짝.Key & If(차이 > 0, "+", "") & 차이)
            Next
        Catch
        End Try
        ' On an exception, the entries collected so far are still returned.
        Return 결과
    End Function

    Private Function 실제시수(학년 As Integer, 반 As Integer, 연도 As String) As Dictionary(Of String, Integer)
        ' The keys of the result are looked up with the abbreviations from 약자, so they only match
        ' when they use the same abbreviations.
        Return Modules.YearTime.YearGridDbReader.수업칸세기(학년, 반, 연도)
    End Function

    '교과명(정식) → 약자
    Private Function 약자(교과명 As String) As String
        ' Unlisted names return "", and the caller skips those rows.
        Select Case 교과명.Trim()
            Case "국어" : Return "국"
            Case "수학" : Return "수"
            Case "사회" : Return "사"
            Case "도덕" : Return "도"
            Case "과학" : Return "과"
            Case "실과" : Return "실"
            Case "체육" : Return "체"
            Case "음악" : Return "음"
            Case "미술" : Return "미"
            Case "영어" : Return "영"
            Case "바른생활" : Return "바"
            Case "슬기로운생활" : Return "슬"
            Case "즐거운생활" : Return "즐"
            Case "통합", "통합교과" : Return "통"
            Case "창의적체험활동" : Return "창"
            Case "학교자율시간" : Return "학"
            Case Else : Return ""
        End Select
    End Function

End Module
End Namespace
