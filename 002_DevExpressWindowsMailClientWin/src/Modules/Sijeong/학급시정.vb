Namespace Modules.Sijeong
''' <summary>
''' (학년 + 반) 단위 운영 시간표 설정 한 건입니다.
''' 단일 정본이 가지는 <see cref="물려받음"/> 플래그로, 각 반이 학년 정본을
''' 기반으로 두는지(True) 자체 설정으로 떼어낸 것(False)을 표시합니다.
''' </summary>
Public Class 학급시정
    ''' <summary>학년 (1~6)</summary>
    Public Property 학년 As Integer
    ''' <summary>반</summary>
    Public Property 반 As Integer

    ''' <summary>첫교시 시작 시각 (hhmm 문자열, 예: "0900")</summary>
    Public Property 첫교시 As String = "0900"
    ''' <summary>한 교시 길이(분)</summary>
    Public Property 수업분 As Integer = 40
    ''' <summary>쉬는시간 길이(분)</summary>
    Public Property 쉬는분 As Integer = 10
    ''' <summary>중간놀이 길이(분). 0이면 중간놀이 없음. 양수면 2교시 뒤 쉬는시간 대신 쓰임.</summary>
    Public Property 중간놀이분 As Integer = 0

    ''' <summary>급식시작 시각 (hhmm 문자열)</summary>
    Public Property 급식시작 As String = ""
    ''' <summary>급식 길이(분)</summary>
    Public Property 급식분 As Integer = 30
    ''' <summary>오교시시작 시각 (hhmm 문자열)</summary>
    Public Property 오교시시작 As String = ""

    ''' <summary>급식 앞 교시 수 (3~5)</summary>
    Public Property 급식앞교시 As Integer = 4
    ''' <summary>최대교시 (초등 1~2학년=5, 3학년 이상=6)</summary>
    Public Property 최대교시 As Integer = 6

    ''' <summary>
    ''' 학년 단위 정본에서 떼어낸 자체 설정이면 False.
    ''' 학년 단위로 같이 관리되는 반은 True.
    ''' </summary>
    Public Property 물려받음 As Boolean = False

    Public Function 사본() As 학급시정
        ' Every field is a value type or an immutable string, so the shallow copy can be edited
        ' without affecting the source.
        Return MemberwiseClone()
    End Function

#Region "시각 변환 도우미 (hhmm 문자열 ↔ 자정 기준 분)"

    ''' <summary>hhmm 문자열을 자정 기준 분으로. 빈값/잘못된 형식이면 -1</summary>
    Public Shared Function 분(hhmm As String) As Integer
        Try
            Dim 글 = If(hhmm, "").Trim()
            If 글 = "" Then Return -1

            '전각 숫자는 반각으로 바로잡고, 숫자가 아닌 글자는 버린다.
            Dim 다듬은 As New System.Text.StringBuilder()
            For Each 글자 As Char In 글
                ' Full-width digits become ASCII and separators are dropped, so "０９:００" and
                ' "09:00" both become "0900".
                If 글자 >= "０"c AndAlso 글자 <= "９"c Then
                    다듬은.Append(ChrW(AscW(글자) - AscW("０"c) + AscW("0"c)))
                ElseIf Char.IsDigit(글자) Then
                    다듬은.Append(글자)
                End If
            Next
            Dim 숫자 = 다듬은.ToString()
            If 숫자.Length < 3 OrElse 숫자.Length > 4 Then Return -1
            ' A three-digit value is an hour with one digit, e.g. "900" becomes "0900", which is
            ' 540 minutes.
            If 숫자.Length = 3 Then 숫자 = "0" & 숫자

            Dim 시 = Integer.Parse(숫자.Substring(0, 2))
            Dim 분값 = Integer.Parse(숫자.Substring(2, 2))
            If 시 < 0 OrElse 시 > 23 OrElse 분값 < 0 OrElse 분값 > 59 Then Return -1

            Return 시 * 60 + 분값
        Catch
            Return -1
        End Try
    End Function

    ''' <summary>자정 기준 분을 hhmm 문자열로</summary>
    Public Shared Function 시각(mm As Integer) As String
        ' Only 0 to 1439 minutes, within a single day, produce text.
        If mm < 0 OrElse mm >= 1440 Then Return ""
        Return (mm \ 60).ToString("00") & (mm Mod 60).ToString("00")
    End Function

    ''' <summary>hhmm 문자열을 시:분 보기 문자열로</summary>
    Public Shared Function 보기(hhmm As String) As String
        Dim mm = 분(hhmm)
        If mm < 0 Then Return ""
        Return (mm \ 60).ToString("00") & ":" & (mm Mod 60).ToString("00")
    End Function

#End Region

    ''' <summary>
    ''' 교시·쉬는시간·중간놀이·급식·하교를 합친 하루 시간표 도막 목록.
    ''' 시계에 쓰이는 하루시간표를 만들 때 씁니다.
    ''' </summary>
    Public Function 하루() As List(Of 도막)
        Dim ret As New List(Of 도막)
        Dim 앞 = 분(Me.첫교시)
        If 앞 < 0 Then Return ret

        Dim 수업 = Math.Max(10, Me.수업분)
        Dim 쉬는 = Math.Max(0, Me.쉬는분)
        Dim 앞전 = Math.Min(5, Math.Max(3, Me.급식앞교시))
        ' Morning periods are capped by both the pre-lunch count (clamped to 3 to 5) and the daily
        ' maximum, e.g. 급식앞교시 = 4 and 최대교시 = 6 give 4 morning periods.
        Dim 최대 = Math.Min(앞전, Math.Max(1, Me.최대교시))

        '1) 급식 앞 교시
        Dim 좌표 = 앞
        For k = 1 To 최대
            ret.Add(New 도막 With {.갈래 = "교시", .번호 = k, .시작 = 좌표, .끝 = 좌표 + 수업})
            좌표 += 수업
            ' Mid-morning play needs at least three morning periods, because there is no gap after
            ' the last one.
            If k < 최대 Then
                Dim 쉬창 = 쉬는
                '두 번째 교시 뒤에 놀이 시간이 있으면 쉬는시간 대신 놀이 시간을 넣음
                If k = 2 AndAlso Me.중간놀이분 > 0 Then 쉬창 = Me.중간놀이분
                If 쉬창 > 0 Then
                    ret.Add(New 도막 With {.갈래 = If(k = 2 AndAlso Me.중간놀이분 > 0, "중간놀이", "쉬는"), .시작 = 좌표, .끝 = 좌표 + 쉬창})
                End If
                좌표 += 쉬창
            End If
        Next

        '2) 급식 앞 교시 끝 → 급식 시작
        Dim 암 = 분(급식시작)
        ' A missing lunch start, or one earlier than the end of the morning, moves lunch to the
        ' end of the morning.
        If 암 < 0 Then 암 = 좌표
        If 암 < 좌표 Then 암 = 좌표
        If 암 > 좌표 Then
            ret.Add(New 도막 With {.갈래 = "쉬는", .시작 = 좌표, .끝 = 암})
        End If

        '3) 급식
        Dim 여시 = 분(Me.오교시시작)
        Dim 끝 = 암 + Math.Max(10, Me.급식분)
        ' The afternoon start replaces the lunch end only when afternoon periods exist and it
        ' falls at least 10 minutes after lunch begins.
        If 최대교시 >= 최대 + 1 AndAlso 여시 >= 0 AndAlso 여시 >= (암 + 10) Then
            끝 = 여시
        End If
        ret.Add(New 도막 With {.갈래 = "급식", .시작 = 암, .끝 = 끝})
        좌표 = 끝

        If 최대교시 >= 최대 + 1 Then
            '4) 급식 뒤 → 오후 교시 시작
            Dim 뒷잔 = 여시
            ' With no afternoon start given, the afternoon begins one break after lunch ends.
            If 뒷잔 < 0 Then 뒷잔 = 좌표 + 쉬는
            If 뒷잔 < 좌표 Then 뒷잔 = 좌표
            If 뒷잔 > 좌표 Then
                ret.Add(New 도막 With {.갈래 = "쉬는", .시작 = 좌표, .끝 = 뒷잔})
            End If
            좌표 = 뒷잔

            '5) 오후 교시
            For k = 최대 + 1 To 최대교시
                ret.Add(New 도막 With {.갈래 = "교시", .번호 = k, .시작 = 좌표, .끝 = 좌표 + 수업})
                좌표 += 수업
                If k < 최대교시 Then
                    If 쉬는 > 0 Then
                        ret.Add(New 도막 With {.갈래 = "쉬는", .시작 = 좌표, .끝 = 좌표 + 쉬는})
                    End If
                    좌표 += 쉬는
                End If
            Next
        End If

        '6) 하교
        ret.Add(New 도막 With {.갈래 = "하교", .시작 = 좌표, .끝 = 좌표})

        Return ret
    End Function

    ''' <summary>n교시의 (시작, 끝) 분. 없으면 (-1,-1)</summary>
    Public Function 교시시각(n As Integer) As Tuple(Of Integer, Integer)
        ' Each call rebuilds the whole day from the current settings.
        For Each 도막 In 하루()
            If 도막.갈래 = "교시" AndAlso 도막.번호 = n Then Return Tuple.Create(도막.시작, 도막.끝)
        Next
        Return Tuple.Create(-1, -1)
    End Function

    ''' <summary>급식 도막의 (시작, 끝) 분</summary>
    Public Function 급식시각() As Tuple(Of Integer, Integer)
        For Each 도막 In 하루()
            If 도막.갈래 = "급식" Then Return Tuple.Create(도막.시작, 도막.끝)
        Next
        Return Tuple.Create(-1, -1)
    End Function

    ''' <summary>하교 시각(자정 기준 분). 없으면 -1</summary>
    Public Function 하교시각() As Integer
        ' Dismissal is always the last segment, so -1 comes back only when the first-period start
        ' cannot be read.
        Dim 마침 = 하루().LastOrDefault(Function(x) x.갈래 = "하교")
        Return If(마침 Is Nothing, -1, 마침.시작)
    End Function

    ''' <summary>학년·반에 맞춘 표준 학급시정을 만든다.</summary>
    Public Shared Function 표준형(hak As Integer, ban As Integer) As 학급시정
        Dim 시정 As New 학급시정 With {
            .학년 = hak, .반 = ban,
            .첫교시 = "0900", .수업분 = 40, .쉬는분 = 10, .급식분 = 30,
            .물려받음 = True
        }
        시정.최대교시 = If(hak <= 2, 5, 6)
        Dim 틀 = Math.Max(1, Math.Min(6, hak))
        시정.급식시작 = 시각(730 + (틀 - 1) * 10)   '학년이 올라갈수록 급식 시작이 10분씩 늦어짐
        Return 시정
    End Function

    ''' <summary>하루시간표 한 자리(갈래, 번호, 시작분, 끝분)</summary>
    Public Class 도막
        Public 갈래 As String = "교시"   '"교시", "쉬는", "중간놀이", "급식", "하교"
        Public 번호 As Integer = 0      '교시 번호(갈래=교시일 때 의미 있음)
        Public 시작 As Integer = -1      '자정 기준 분
        Public 끝 As Integer = -1        '자정 기준 분

        Public ReadOnly Property 시작글 As String
            Get
                ' An unset time of -1 turns into an empty string.
                Return 학급시정.보기(시각(시작))
            End Get
        End Property

        Public ReadOnly Property 끝글 As String
            Get
                Return 학급시정.보기(시각(끝))
            End Get
        End Property

        Public ReadOnly Property 이름 As String
            Get
                Select Case 갈래
                    Case "교시" : Return 번호 & "교시"
                    Case Else : Return 갈래
                End Select
            End Get
        End Property

        ''' <summary>이 자리를 표에 적을 글 조각들 — 이름, 시작, 끝 (빈 것은 뺀다)</summary>
        Public ReadOnly Property 글감들 As List(Of String)
            Get
                Return New List(Of String) From {이름, 시작글, 끝글}.Where(Function(t) t <> "").ToList()
            End Get
        End Property
    End Class
End Class
End Namespace
