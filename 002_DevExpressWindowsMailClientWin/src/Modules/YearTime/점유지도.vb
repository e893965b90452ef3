Namespace Modules.YearTime

    ''' <summary>
    ''' 칸의 주인 종류. 값이 순위이며 큰 값이 작은 값을 이깁니다
    ''' (공휴일 > 방학 > 행사일 > 행사 > 비교과 > 전담 > 고정). 없음은 빈 칸입니다.
    ''' </summary>
    Public Enum 점유주체
        없음 = 0
        고정 = 1
        전담 = 2
        비교과 = 3
        행사 = 4
        행사일 = 5
        방학 = 6
        공휴일 = 7
    End Enum

    ''' <summary>한 칸에 적힌 정보입니다. "누가/어디서/언제" = 출처+교시.</summary>
    Public NotInheritable Class 점유정보
        Public ReadOnly Property 주체 As 점유주체
        Public ReadOnly Property 표시 As String    ' 행사 이름·방학 종류·교과목 등 화면에 보일 짧은 말
        Public ReadOnly Property 출처 As String    ' 무엇 때문에 닫혔나(QA 추적용)
        Public ReadOnly Property 날짜 As String    ' "yyyyMMdd"
        Public ReadOnly Property 교시 As Integer

        ''' <summary>
        ''' Nothing strings become "", so ToString and callers can compare with "" without null
        ''' checks.
        ''' </summary>
        Public Sub New(who As 점유주체, disp As String, src As String, Optional ymd As String = "", Optional gyosi As Integer = 0)
            주체 = who
            표시 = If(disp, "")
            출처 = If(src, "")
            날짜 = If(ymd, "")
            교시 = gyosi
        End Sub

        Public Overrides Function ToString() As String
            Dim sb As New System.Text.StringBuilder()
            sb.Append(주체.ToString())
            If 표시 <> "" Then sb.Append("[").Append(표시).Append("]")
            If 날짜 <> "" Then sb.Append(" ").Append(날짜)
            If 교시 > 0 Then sb.Append(" ").Append(교시).Append("교시")
            If 출처 <> "" Then sb.Append(" ← ").Append(출처)
            Return sb.ToString()
        End Function
    End Class

    ''' <summary>
    ''' 한 시간표의 모든 칸이 누구의 것인지를 기억하는 지도입니다.
    ''' 한 칸에 한 주체만 둡니다. 순위 = 점유주체 열거의 값입니다.
    ''' </summary>
    Public NotInheritable Class 점유지도
        ''' <summary>
        ''' Every lookup builds a fresh 칸키, so keys must compare by row and column values.
        ''' </summary>
        Private ReadOnly _칸 As New Dictionary(Of 칸키, 점유정보)

        Public ReadOnly Property 개수 As Integer
            Get
                Return _칸.Count
            End Get
        End Property

        Public ReadOnly Property 비었는가 As Boolean
            Get
                Return _칸.Count = 0
            End Get
        End Property

        Public Sub 초기화()
            _칸.Clear()
        End Sub

        ''' <summary>주체의 순위(열거값).</summary>
        Public Shared Function 순위(who As 점유주체) As Integer
            Return CInt(who)
        End Function

        ''' <summary>
        ''' 한 칸을 차지합니다. 이미 들어 있는 주인의 순위 값이 놓으려는 주체보다 크면
        ''' 놓지 않습니다(같은 순위면 나중 것이 덮음).
        ''' </summary>
        Public Function 설정(r As Integer, c As Integer, who As 점유주체,
                             Optional disp As String = "", Optional src As String = "",
                             Optional ymd As String = "", Optional gyosi As Integer = 0) As Boolean
            ' 없음 is never stored, so 주인 returning 없음 always means the cell is empty.
            If who = 점유주체.없음 Then Return False
            Dim k = New 칸키(r, c)
            Dim 기존 As 점유정보 = Nothing
            If _칸.TryGetValue(k, 기존) AndAlso 기존 IsNot Nothing Then
                ' Only a strictly higher stored rank blocks the write. An equal rank replaces the
                ' whole entry, including its text and source.
                If 순위(기존.주체) > 순위(who) Then Return False
            End If
            _칸(k) = New 점유정보(who, disp, src, ymd, gyosi)
            Return True
        End Function

        ''' <summary>칸을 비웁니다(잘못된 점유를 풀 때). 비웠으면 True.</summary>
        Public Function 해제(r As Integer, c As Integer) As Boolean
            ' Removes the cell whatever its rank.
            Return _칸.Remove(New 칸키(r, c))
        End Function

        Public Function 있는가(r As Integer, c As Integer) As Boolean
            Return _칸.ContainsKey(New 칸키(r, c))
        End Function

        Public Function 주인(r As Integer, c As Integer) As 점유주체
            Dim v As 점유정보 = Nothing
            If _칸.TryGetValue(New 칸키(r, c), v) AndAlso v IsNot Nothing Then Return v.주체
            Return 점유주체.없음
        End Function

        Public Function 정보(r As Integer, c As Integer) As 점유정보
            Dim v As 점유정보 = Nothing
            ' Returns Nothing for an empty cell, so callers must check before use.
            If _칸.TryGetValue(New 칸키(r, c), v) Then Return v
            Return Nothing
        End Function

        ''' <summary>점유된 칸인가 — 교과 입장에서는 막혀 있습니다.</summary>
        Public Function 교과막힘(r As Integer, c As Integer) As Boolean
            ' Any occupant blocks, whatever its rank, the same as 있는가.
            Return _칸.ContainsKey(New 칸키(r, c))
        End Function

        Public Function 개수별(who As 점유주체) As Integer
            Dim n = 0
            For Each kv In _칸
                If kv.Value IsNot Nothing AndAlso kv.Value.주체 = who Then n += 1
            Next
            Return n
        End Function

        ''' <summary>QA 확인용: 주체별 칸 수.</summary>
        Public Function 요약() As String
            Dim sb As New System.Text.StringBuilder()
            ' 합 counts every stored cell, so owners missing from this list still add to it.
            For Each w In {점유주체.공휴일, 점유주체.방학, 점유주체.행사일, 점유주체.행사, 점유주체.비교과, 점유주체.전담, 점유주체.고정}
                sb.Append(w.ToString()).Append("=").Append(개수별(w)).Append(" ")
            Next
            sb.Append("/ 합=").Append(_칸.Count)
            Return sb.ToString()
        End Function

        ''' <summary>QA 추적: 칸마다 "(행,열) 주체[표시] 날짜 교시 ← 출처"를 나란히 씁니다.</summary>
        Public Function 덤프() As String
            Dim sb As New System.Text.StringBuilder()
            ' Ordering by row then column keeps dumps of the same map identical.
            For Each kv In _칸.OrderBy(Function(x) x.Key.행).ThenBy(Function(x) x.Key.열)
                Dim v = kv.Value
                sb.Append("(").Append(kv.Key.행).Append(",").Append(kv.Key.열).Append(") ")
                sb.AppendLine(If(v IsNot Nothing, v.ToString(), "?"))
            Next
            Return sb.ToString()
        End Function

        ''' <summary>행사/방학 칸의 태그(holiday/vacation...)를 점유주체로 옮깁니다. 알 수 없으면 없음.</summary>
        Public Shared Function 태그를주체로(tag As String) As 점유주체
            ' Nothing and surrounding spaces are tolerated. An unknown tag gives 없음, which 설정
            ' refuses to store.
            Select Case (If(tag, "")).Trim()
                Case "holiday" : Return 점유주체.공휴일
                Case "vacation" : Return 점유주체.방학
                Case "eventday" : Return 점유주체.행사일
                Case "event" : Return 점유주체.행사
                Case "jeondam" : Return 점유주체.전담
                Case "fixed" : Return 점유주체.고정
                Case Else : Return 점유주체.없음
            End Select
        End Function
    End Class

End Namespace
