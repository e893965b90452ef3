Option Strict On

Namespace Modules.Haksa
    ''' <summary>
    ''' 학사일정 주요 행사일 입력 모델 (학기 구간 산출용).
    ''' </summary>
    Public Class 학사일정입력
        ''' <summary>'시업식' — 일학기 시작일</summary>
        Public Property 시업식 As Date
        ''' <summary>'입학식' — 1학년 일학기 시작일</summary>
        Public Property 입학식 As Date
        ''' <summary>'여름방학식' — 일학기 첫 구간 종료일</summary>
        Public Property 여름방학식 As Date
        ''' <summary>'여름개학식' — 여름방학 후 재개일</summary>
        Public Property 여름개학식 As Date
        ''' <summary>'2학기시작일' — 이학기 시작일</summary>
        Public Property 이학기시작일 As Date
        ''' <summary>'겨울방학식'</summary>
        Public Property 겨울방학식 As Date
        ''' <summary>'겨울개학식' — 겨울방학 후 재개일</summary>
        Public Property 겨울개학식 As Date
        ''' <summary>'졸업식' (6학년 학년 종료일)</summary>
        Public Property 졸업식 As Date
        ''' <summary>'종업식' (학년 종료일)</summary>
        Public Property 종업식 As Date
    End Class

    ''' <summary>수업일수 산출 결과: 일학기/이학기.</summary>
    Public Structure 수업일수결과
        Public 일학기 As Integer
        Public 이학기 As Integer

        ''' <summary>
        ''' Annual total is simply the sum of both semesters.
        ''' </summary>
        Public ReadOnly Property 연간 As Integer
            Get
                Return 일학기 + 이학기
            End Get
        End Property
    End Structure

    ''' <summary>주차 한 건 (기간, 라벨, 수업일수).</summary>
    Public Class 주차
        Public Property 시작 As Date
        Public Property 종료 As Date
        Public Property 라벨 As String
        Public Property 수업일수 As Integer
    End Class

    ''' <summary>
    ''' 수업일수 산출 공통클래스 (순수 계산 클래스).
    ''' 학년별 일학기/이학기, 월별, 주차별 수업일수를 산출하며
    ''' <see cref="슬롯주매핑"/> 으로 슬롯과 주차를 매핑한다.
    ''' </summary>
    Public NotInheritable Class 학사일정계산기
        ''' <summary>
        ''' Only shared members exist, so no instance is created.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' 단일 기간 수업일수. 일요일은 제외, 토요일은 토요 목록에 있을 때만 1일로 계상,
        ''' 평일은 공휴 목록에 없을 때 계상. 방학 목록에 포함된 날과
        ''' 월필터(0=전체) 밖의 날은 제외.
        ''' </summary>
        Private Shared Function 구간일수(s As Date, e As Date,
                                     공휴 As ISet(Of Date), 토요 As ISet(Of Date),
                                     방학 As ISet(Of Date), 월필터 As Integer) As Integer
            ' Nothing for Date is DateTime.MinValue and marks an unset date. An unset bound or a
            ' reversed range counts 0.
            If s = Nothing OrElse e = Nothing OrElse e < s Then Return 0
            Dim cnt As Integer = 0
            Dim d As Date = s
            Do While d <= e
                ' Days outside the month filter fall through this empty branch and are not
                ' counted.
                If 월필터 <> 0 AndAlso d.Month <> 월필터 Then
                ElseIf (방학 IsNot Nothing AndAlso 방학.Contains(d)) Then
                    '방학목록에 포함된 날은 수업일수 제외
                Else
                    ' Sundays never count. A Saturday counts only when listed in 토요, and 공휴 is not
                    ' checked for it. A Nothing set counts as empty, so Monday to Sunday with no
                    ' sets gives 5.
                    Select Case d.DayOfWeek
                        Case DayOfWeek.Sunday
                        Case DayOfWeek.Saturday
                            If 토요 IsNot Nothing AndAlso 토요.Contains(d) Then cnt += 1
                        Case Else
                            If 공휴 Is Nothing OrElse Not 공휴.Contains(d) Then cnt += 1
                    End Select
                End If
                d = d.AddDays(1)
            Loop
            Return cnt
        End Function

        Public Shared Function 수업일수(시작 As Date, 종료 As Date,
                                     공휴 As ISet(Of Date), 토요 As ISet(Of Date)) As Integer
            ' Counts the whole range with no vacation set and no month filter.
            Return 구간일수(시작, 종료, 공휴, 토요, Nothing, 0)
        End Function

        ''' <summary>학년 마지막 행사명 (6학년은 '졸업식', 그 외 '종업식').</summary>
        Public Shared Function 학년끝항목(학년 As Integer) As String
            Return If(학년 = 6, "졸업식", "종업식")
        End Function

        ''' <summary>학년별 학기 구간(1학기/2학기)을 산출. 시작/종료 일자 쌍 리스트로 반환.</summary>
        Private Shared Sub 학기구간(입력 As 학사일정입력, 학년 As Integer,
                                ByRef s1 As List(Of Date()), ByRef s2 As List(Of Date()))
            s1 = New List(Of Date())()
            s2 = New List(Of Date())()
            ' Nothing input yields two empty lists, so every count derived from them is 0.
            If 입력 Is Nothing Then Exit Sub

            ' Grade 1 starts at 입학식 instead of 시업식, and grade 6 ends at 졸업식 instead of 종업식.
            Dim sy As Date = If(학년 = 1, 입력.입학식, 입력.시업식)
            Dim ey As Date = If(학년 = 6, 입력.졸업식, 입력.종업식)
            ' 2학기 첫날: 2학기시작일이 없으면 여름개학식
            Dim 이학기첫날 As Date = If(입력.이학기시작일 > Nothing, 입력.이학기시작일,
                                      입력.여름개학식)
            Dim s1E As Date
            ' 여름개학식부터 2학기 첫날 전날까지가 1학기 나머지 구간
            If (이학기첫날 > Nothing) Then
                ' The day before the 2nd-semester start closes the last 1st-semester segment.
                s1E = 이학기첫날.AddDays(-1)
            Else
                s1E = Nothing
            End If
            ' 1학기 첫 구간은 여름방학식까지
            Dim 여름방학식 As Date = 입력.여름방학식

            Dim 겨울방학식 As Date = 입력.겨울방학식
            ' For grades other than 6 this fallback falls after ey, so the 2nd semester stays one
            ' segment.
            If 겨울방학식 = Nothing AndAlso 입력.종업식 > Nothing Then
                겨울방학식 = 입력.종업식.AddDays(1)
            End If
            Dim 겨울개학 As Date = 입력.겨울개학식

            ' 학기별 구간
            If sy > Nothing AndAlso 여름방학식 > Nothing Then s1.Add(New Date() {sy, 여름방학식})
            ' Example: 여름개학식 8/20 and 2학기시작일 9/1 give 8/20–8/31. When 2학기시작일 is unset, s1E falls
            ' before 여름개학식 and this segment is dropped. Days between 여름방학식 and 여름개학식 lie in no
            ' segment, while both ceremony days count.
            If 입력.여름개학식 > Nothing AndAlso s1E > Nothing AndAlso Not s1E < 입력.여름개학식 Then s1.Add(New Date() {입력.여름개학식, s1E})
            If 이학기첫날 > Nothing AndAlso ey > Nothing Then
                ' A split needs both winter dates set, 겨울방학식 before ey, and the two dates unequal.
                ' Both segments are inclusive, so only days strictly between the ceremonies are
                ' left out.
                If 겨울방학식 > Nothing AndAlso 겨울개학 > Nothing AndAlso 겨울방학식 < ey AndAlso 겨울방학식 <> 겨울개학 Then
                    ' 겨울방학을 사이에 두고 두 구간으로 분리
                    s2.Add(New Date() {이학기첫날, 겨울방학식})
                    s2.Add(New Date() {겨울개학, ey})
                Else
                    s2.Add(New Date() {이학기첫날, ey})
                End If
            End If
        End Sub

        ''' <summary>학년별 학기 구간 (외부 공개용).</summary>
        Public Shared Sub 학기구간공개(입력 As 학사일정입력, 학년 As Integer,
                                   ByRef s1 As List(Of Date()), ByRef s2 As List(Of Date()))
            학기구간(입력, 학년, s1, s2)
        End Sub

        ''' <summary>
        ''' No vacation set is applied here; vacations are excluded only by the segment bounds.
        ''' </summary>
        Public Shared Function 학년수업일수(입력 As 학사일정입력, 학년 As Integer,
                                      공휴 As ISet(Of Date), 토요 As ISet(Of Date)) As 수업일수결과
            Dim s1 As List(Of Date()) = Nothing, s2 As List(Of Date()) = Nothing
            학기구간(입력, 학년, s1, s2)
            Dim r As New 수업일수결과()
            For Each p As Date() In s1
                r.일학기 += 구간일수(p(0), p(1), 공휴, 토요, Nothing, 0)
            Next
            For Each p As Date() In s2
                r.이학기 += 구간일수(p(0), p(1), 공휴, 토요, Nothing, 0)
            Next
            Return r
        End Function

        ''' <summary>월별수업일수 (1학기+2학기 합계).</summary>
        Public Shared Function 월별수업일수(입력 As 학사일정입력, 학년 As Integer, 월 As Integer,
                                      공휴 As ISet(Of Date), 토요 As ISet(Of Date)) As Integer
            Dim p = 월별수업일수_학기분리(입력, 학년, 월, 공휴, 토요)
            Return p.Item1 + p.Item2
        End Function

        ''' <summary>월별수업일수 — 1학기/2학기 분리 반환.</summary>
        Public Shared Function 월별수업일수_학기분리(입력 As 학사일정입력, 학년 As Integer, 월 As Integer,
                                              공휴 As ISet(Of Date), 토요 As ISet(Of Date)) As (일학기 As Integer, 이학기 As Integer)
            ' The month filter matches the month number only, not the year.
            Dim s1 As List(Of Date()) = Nothing, s2 As List(Of Date()) = Nothing
            학기구간(입력, 학년, s1, s2)
            Dim h1 As Integer = 0, h2 As Integer = 0
            For Each p As Date() In s1
                h1 += 구간일수(p(0), p(1), 공휴, 토요, Nothing, 월)
            Next
            For Each p As Date() In s2
                h2 += 구간일수(p(0), p(1), 공휴, 토요, Nothing, 월)
            Next
            Return (h1, h2)
        End Function

        ''' <summary>
        ''' 주차 기간 라벨. 예: "4.13- 4.17", "4. 6- 4.10". 월 뒤에 마침표,
        ''' 10 미만의 일은 앞에 공백 1칸을 붙여 길이를 맞춘다.
        ''' </summary>
        Public Shared Function 주차라벨(시작 As Date, 종료 As Date) As String
            Return 시작.Month & "." & If(시작.Day < 10, " " & 시작.Day.ToString(), 시작.Day.ToString()) &
                   "- " & 종료.Month & "." & If(종료.Day < 10, " " & 종료.Day.ToString(), 종료.Day.ToString())
        End Function

        ''' <summary>
        ''' 학기구간을 월~일 고정 7일 주로 분할한 주차 리스트. 첫 주 시작일을
        ''' 해당 주의 월요일까지 앞으로 당긴 뒤 7일 단위로 절단하고,
        ''' 구간과 교집합 없는 주는 제외한다. 라벨은 시작일~금요일(학기종료로 절단).
        ''' </summary>
        Public Shared Function 주차목록(학기시작 As Date, 학기종료 As Date,
                                  공휴 As ISet(Of Date), 토요 As ISet(Of Date),
                                  방학 As ISet(Of Date)) As List(Of 주차)
            Dim 결과 As New List(Of 주차)()
            If 학기시작 = Nothing OrElse 학기종료 = Nothing OrElse 학기종료 < 학기시작 Then Return 결과

            Dim weekStart As Date = 학기시작
            ' Example: a semester starting Wednesday 3/4 gets a first week from Monday 3/2, and 시작
            ' is then clipped to 3/4.
            Do While weekStart.DayOfWeek <> DayOfWeek.Monday
                weekStart = weekStart.AddDays(-1)
            Loop

            Do While weekStart <= 학기종료
                Dim 표시시작 As Date = weekStart
                Dim 표시종료 As Date = weekStart.AddDays(6)
                If 표시종료 >= 학기시작 AndAlso 표시시작 <= 학기종료 Then
                    Dim zzS As Date = If(표시시작 < 학기시작, 학기시작, 표시시작)
                    ' The label ends on Friday or at the semester end, while 종료 and the count run
                    ' through Sunday.
                    Dim w As Date = weekStart.AddDays(4)
                    Dim wE As Date = If(w > 학기종료, 학기종료, w)
                    Dim zzE As Date = If(표시종료 > 학기종료, 학기종료, 표시종료)

                    ' Only weekly counts exclude days in 방학.
                    Dim cnt As Integer = 구간일수(zzS, zzE, 공휴, 토요, 방학, 0)

                    결과.Add(New 주차 With {
                        .시작 = zzS,
                        .종료 = zzE,
                        .라벨 = 주차라벨(zzS, wE),
                        .수업일수 = cnt
                    })
                End If

                weekStart = weekStart.AddDays(7)
            Loop

            Return 결과
        End Function

        ''' <summary>
        ''' 각 슬롯(시작~종료)에 그 기간 안에서 시작하는 첫 미사용 주차를 매핑한다.
        ''' 한 주차는 한 슬롯에만 매핑되며, 슬롯 길이와 같은 길이의
        ''' 주차 인덱스 배열(-1=미매칭)을 반환한다.
        ''' </summary>
        Public Shared Function 슬롯주매핑(슬롯시작 As IList(Of Date), 슬롯종료 As IList(Of Date),
                                    주시작 As IList(Of Date)) As Integer()
            ' A Nothing list counts as empty. Dim with upper bound -1 makes a zero-length array.
            Dim n As Integer = If(슬롯시작 Is Nothing, 0, 슬롯시작.Count)
            Dim result(n - 1) As Integer
            Dim m As Integer = If(주시작 Is Nothing, 0, 주시작.Count)
            Dim used(m - 1) As Boolean
            ' Slots are matched greedily in order, each taking the first unused week by index
            ' whose start lies within the slot, ends inclusive. Example: slots 3/2–3/8 and
            ' 3/2–3/15 with weeks 3/2 and 3/9 give {0, 1}.
            For s As Integer = 0 To n - 1
                result(s) = -1
                Dim zS As Date = 슬롯시작(s)
                ' 슬롯종료 must hold at least as many items as 슬롯시작.
                Dim zE As Date = 슬롯종료(s)
                For wi As Integer = 0 To m - 1
                    If used(wi) Then Continue For
                    Dim wS As Date = 주시작(wi)
                    If wS >= zS AndAlso wS <= zE Then
                        result(s) = wi
                        used(wi) = True
                        Exit For
                    End If
                Next
            Next
            Return result
        End Function
    End Class

End Namespace
