Namespace Modules
''' <summary>학년별 「표준」 연간시수 — 국가수준 교육과정 기준을 코드에 담아 둔 것.</summary>
Public NotInheritable Class 기준시수표

    ''' <summary>기본 수업주수. 학사일정이 없거나 계산이 어긋날 때 쓴다.</summary>
    Public Const 기본수업주수 As Double = 38

    Private Sub New()
    End Sub

    ''' <summary>연간에서 해당 학년의 표준 시수. 1~6학년만.</summary>
    Public Shared Function 연간표준(hak As Integer) As Dictionary(Of String, Integer)
        Select Case hak
            Case 1
                Return New Dictionary(Of String, Integer) From {
                    {"국어", 244}, {"수학", 120}, {"통합", 362}, {"창체", 138}, {"학교", 0}}
            Case 2
                Return New Dictionary(Of String, Integer) From {
                    {"국어", 238}, {"수학", 136}, {"통합", 406}, {"창체", 100}, {"학교", 0}}
            Case 3, 4
                Return New Dictionary(Of String, Integer) From {
                    {"국어", 204}, {"도덕", 34}, {"사회", 102}, {"수학", 136},
                    {"과학", 102}, {"체육", 102}, {"음악", 68}, {"미술", 68},
                    {"영어", 68}, {"창체", 102}, {"학교", 0}}
            Case Else ' 5·6학년
                Return New Dictionary(Of String, Integer) From {
                    {"국어", 204}, {"도덕", 34}, {"사회", 102}, {"수학", 136},
                    {"과학", 102}, {"실과", 68}, {"체육", 102}, {"음악", 68},
                    {"미술", 68}, {"영어", 102}, {"창체", 102}, {"학교", 0}}
        End Select
    End Function

    ''' <summary>그 학년 학사일정에서 실제 수업주수를 계산한다. 학사일정이 없으면 기본 38주.
    ''' 공휴일은 뺀다.
    ''' 연간 수업주수는 30~45 사이여야 말이 되므로, 그 밖의 값은 계산이 어긋난 것으로 보고
    ''' 기본 38주를 쓴다.</summary>
    Public Shared Function 수업주수(hak As Integer) As Double
        Try
            Dim db = Data.EasyEduDb.Get학사일정(hak)
            If db Is Nothing OrElse db.Rows.Count = 0 Then Return 기본수업주수
            Dim 행사 As New Haksa.학사일정입력
            For Each r As DataRow In db.Rows
                Dim 항목 = CStr(r("항목명")).Replace(" ", "").Trim()
                Dim 날짜 As Date
                If Not Date.TryParse(CStr(r("날짜")).Trim(), 날짜) Then Continue For
                Select Case 항목
                    Case "시업식" : 행사.시업식 = 날짜
                    Case "입학식" : 행사.입학식 = 날짜
                    Case "여름방학식" : 행사.여름방학식 = 날짜
                    Case "여름개학식" : 행사.여름개학식 = 날짜
                    Case "2학기시작일" : 행사.이학기시작일 = 날짜
                    Case "겨울방학식" : 행사.겨울방학식 = 날짜
                    Case "겨울개학식" : 행사.겨울개학식 = 날짜
                    Case "졸업식" : 행사.졸업식 = 날짜
                    Case "종업식" : 행사.종업식 = 날짜
                End Select
            Next
            Dim 공휴일들 As New HashSet(Of Date)
            Try
                Dim dh = Data.EasyEduDb.Get공휴일(hak)
                If dh IsNot Nothing Then
                    For Each r As DataRow In dh.Rows
                        Dim 날 As Date
                        If Date.TryParse(CStr(r("날짜")).Trim(), 날) Then 공휴일들.Add(날.Date)
                    Next
                End If
            Catch
            End Try
            Dim 결과 = Haksa.학사일정계산기.학년수업일수(행사, hak, 공휴일들, New HashSet(Of Date))
            Dim 연간 As Integer = 결과.연간
            If 연간 <= 0 Then Return 기본수업주수
            Dim 주수 = 연간 / 5.0
            If 주수 < 30 OrElse 주수 > 45 Then Return 기본수업주수 ' 엉뚱한 값은 기본값으로 되돌린다
            Return 주수
        Catch
            Return 기본수업주수
        End Try
    End Function

    ''' <summary>표준 연간시수 ÷ 수업주수 = 주당시수.
    ''' 몫은 내림으로 구하고, 총 주당시수에 모자라는 칸은 나머지가 큰 과목부터 한 시간씩 채운다.
    ''' weeks를 비워 두면 기본 수업주수를 쓴다.</summary>
    Public Shared Function 주당기준(hak As Integer, Optional weeks As Double = 0) As Dictionary(Of String, Integer)
        Dim 연간 As Dictionary(Of String, Integer) = 연간표준(hak)
        Dim 주수 As Double = If(weeks > 0, weeks, 기본수업주수)
        If 주수 <= 0 Then 주수 = 기본수업주수
        Dim 총합 = 0
        For Each p In 연간 : 총합 += p.Value : Next
        Dim 주당총합 As Integer = CInt(Math.Round(총합 / 주수, MidpointRounding.AwayFromZero))
        '연간 나누기 주수의 몫은 내림으로 구하고, 남는 칸만큼
        '나머지가 큰 과목부터 한 시간씩 채운다. (같으면 연간시수가 큰 과목 먼저)
        Dim 결과 As New Dictionary(Of String, Integer)
        Dim 몫합 As Integer = 0
        Dim 나머지목록 As New List(Of KeyValuePair(Of String, Double))
        For Each p In 연간
            Dim 실수 = p.Value / 주수
            Dim 몫 As Integer = CInt(Math.Floor(실수))
            결과(p.Key) = 몫
            몫합 += 몫
            나머지목록.Add(New KeyValuePair(Of String, Double)(p.Key, 실수 - 몫))
        Next
        Dim 남은칸 As Integer = 주당총합 - 몫합
        If 남은칸 > 0 Then
            나머지목록.Sort(Function(a, b)
                                Dim c = b.Value.CompareTo(a.Value)
                                If c <> 0 Then Return c
                                Return 연간(b.Key).CompareTo(연간(a.Key))
                            End Function)
            For i As Integer = 0 To Math.Min(남은칸, 나머지목록.Count) - 1
                결과(나머지목록(i).Key) += 1
            Next
        End If
        Return 결과
    End Function

End Class
End Namespace
