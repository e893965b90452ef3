Imports System.Text

Namespace Modules.Sijeong
''' <summary>
''' [시정] 학교 단위 도우미. 여러 학급(또는 학년)의 급식 시작을 첫 분과 간격으로 한꺼번에 셈하고,
''' 그 결과를 살핀다.
'''
''' 이 모듈은 시간표(SijeongJiwon)나 저장소(SijeongStore)에 쓰지 않는다. 열쇠는 학급 단위 또는
''' 학년 단위이고, 간격은 양수/음수/0 제한이 없다. 채우기와 살피기는 따로다. 살피기는 시간표를
''' 건드리지 않고 5분 격자에서 같은 때에 식당에 있는 줄 수를 세며, 3줄 이상 겹치면 경고한다.
''' 알림을 절로 해소하지 않는다.
''' </summary>
Public Module SijeongBulk

    ''' <summary>
    ''' 열쇠 — 학급마다면 "학년-반", 아니면 "학년학년". 채우기·살피기가 같은 말을 쓴다.
    ''' </summary>
    Public Function 열쇠(v As 학급시정, 학급마다 As Boolean) As String
        Return If(학급마다, v.학년 & "-" & v.반, v.학년 & "학년")
    End Function

    ''' <summary>
    ''' 열쇠 차례 — 줄들에서 나온 열쇠들을 줄들에 나온 차례대로, 겹치지 않게 모은 것.
    ''' </summary>
    Public Function 열쇠차례(줄들 As IEnumerable(Of 학급시정), 학급마다 As Boolean) As List(Of String)
        Dim 차례 As New List(Of String)
        For Each v In 줄들
            Dim k = 열쇠(v, 학급마다)
            If Not 차례.Contains(k) Then 차례.Add(k)
        Next
        Return 차례
    End Function

    ''' <summary>
    ''' 채우기 — 첫 분과 간격에서 셈한다. 학년이 바뀔 때마다 첫 분에 간격이 한 번씩 더 더해지므로,
    ''' 같은 학년의 열쇠들(학급마다면 그 학년의 반들)은 같은 값을 가진다. 간격은 양수/음수/0 제한 없이
    ''' 어떤 값이든 받아들인다. 결과는 "열쇠 → 첫 분"이다.
    ''' </summary>
    Public Function 죽채우기(줄들 As IEnumerable(Of 학급시정), 학급마다 As Boolean, 첫분 As Integer, 간격 As Integer) As Dictionary(Of String, Integer)
        Dim 값들 As New Dictionary(Of String, Integer)
        ' -1 keeps the first grade from advancing the index, so the first grade always gets the
        ' first minute unchanged.
        Dim 지난학년 As Integer = -1
        Dim 학년번호 As Integer = 0
        For Each k In 열쇠차례(줄들, 학급마다)
            ' Key order drives grade numbering: the index rises only when a key's grade differs
            ' from the previous key's grade. With first minute 710 and gap 10, grade 1 keys get
            ' 710 and grade 2 keys get 720. A grade that reappears later counts as a new step.
            Dim 첫번째 = 줄들.First(Function(z) 열쇠(z, 학급마다) = k)   ' 같은 열쇠의 줄들은 학년이 같다
            If 첫번째.학년 <> 지난학년 Then
                If 지난학년 >= 0 Then 학년번호 += 1
                지난학년 = 첫번째.학년
            End If
            값들(k) = 첫분 + 간격 * 학년번호
        Next
        Return 값들
    End Function

    ''' <summary>
    ''' 살피기 — 시간표를 건드리지 않는다. 값들은 열쇠 → (급식 첫 분, 급식 시간(분), 다음 교시 시작 분;
    ''' 음수면 없음)이다. 알림은 셋이다: 급식이 앞 교시 끝보다 이름, 다음 교시가 급식이 끝나기 전에
    ''' 시작함(🔴, 막을 거리), 5분 격자에서 3줄 이상이 함께 먹음(경고).
    ''' </summary>
    ''' <param name="몇들">선택 — 열쇠 → 몇 교시 뒤에 먹나(5=정석). 있으면 그 열쇠에 그 교시를 쓰고, 없거나
    ''' 빠지면 각 줄에 적힌 것.</param>
    Public Function 살피기(줄들 As IEnumerable(Of 학급시정), 학급마다 As Boolean,
                        값들 As Dictionary(Of String, Tuple(Of Integer, Integer, Integer)),
                        Optional 몇들 As Dictionary(Of String, Integer) = Nothing) As List(Of String)
        Dim 알림들 As New List(Of String)
        Dim 사람수 As New Dictionary(Of Integer, Integer)   ' 같은 때(5분 격자)에 식당에 있는 줄 수
        For Each k In 열쇠차례(줄들, 학급마다)
            If Not 값들.ContainsKey(k) Then Continue For
            Dim 값 = 값들(k)
            ' A negative start is skipped entirely and adds nothing to the crowding count.
            If 값.Item1 < 0 Then Continue For
            Dim 교시끝 = 값.Item1 + 값.Item2
            Dim 대표 = 줄들.First(Function(z) 열쇠(z, 학급마다) = k)
            ' All changes go to a copy, so the caller's rows stay unchanged.
            Dim 본 = 대표.사본()
            ' 사본에서 시간칸만 비우고, 몇들이 있으면 이 열쇠가 정하는 교시를 쓴다.
            본.급식시작 = "" : 본.오교시시작 = ""
            If 몇들 IsNot Nothing AndAlso 몇들.ContainsKey(k) Then 본.급식앞교시 = 몇들(k)
            ' The period is held to 3–5 and then capped by 최대교시, which is at least 1. With 급식앞교시 7
            ' and 최대교시 4, period 4 is used.
            Dim 교시 = Math.Min(Math.Min(5, Math.Max(3, 본.급식앞교시)), Math.Max(1, 본.최대교시))
            Dim 끝 = 본.교시시각(교시).Item2
            ' 너무 이른 급식 — 급식 앞 교시가 끝나기 전에 급식이 시작한다.
            If 끝 > 0 AndAlso 값.Item1 < 끝 Then _
                알림들.Add(k & " 급식(" & 글(값.Item1) & ")이 " & 교시 & "교시 끝(" & 글(끝) & ")보다 이릅니다")
            ' 다음 교시가 급식이 끝나기 전에 시작하면 막을 거리(🔴)다.
            If 값.Item3 >= 0 AndAlso 값.Item3 < 교시끝 Then _
                알림들.Add("🔴" & k & " " & (교시 + 1) & "교시(" & 글(값.Item3) & ")가 급식이 끝나기(" & 글(교시끝) & ") 전입니다")
            ' 그 열쇠가 식당에 들어 있는 동안 — 5분 격자로 센다.
            For t = (값.Item1 \ 5) * 5 To 교시끝 - 1 Step 5
                ' Slots start at multiples of five, so every key present in a five-minute span
                ' counts in the same slot. A 712 start lasting 40 minutes fills 710, 715 … 750.
                If Not 사람수.ContainsKey(t) Then 사람수(t) = 0
                사람수(t) += 1
            Next
        Next
        ' Max would throw on an empty collection, so no slots means zero.
        Dim 식당힘 = If(사람수.Count = 0, 0, 사람수.Values.Max())
        If 식당힘 >= 3 Then
            ' 세 줄 이상이 같은 때에 먹으면 경고한다.
            알림들.Add("같은 때에 " & 식당힘 & "개 줄이 함께 먹습니다 — 식당 자리를 확인하십시오")
        End If
        Return 알림들
    End Function

    ''' <summary>
    ''' "막을것" 한 줄을 뽑는다 — 알림들 가운데 🔴로 시작하는 첫 알림, 없으면 빈 문자열.
    ''' 겹침 경고 같은 다른 알림은 막을 거리가 아니다.
    ''' </summary>
    Public Function 막을것(말들 As IEnumerable(Of String)) As String
        ' Returns "" when no alert starts with 🔴.
        Return If(말들.FirstOrDefault(Function(s) s.StartsWith("🔴")), "")
    End Function

    ''' <summary>분을 시:분으로 바꾼다. 없는 때(음수)는 빈 문자열.</summary>
    Public Function 글(mm As Integer) As String
        If mm < 0 Then Return ""
        ' For example, 710 becomes "11:50".
        Return (mm \ 60).ToString("00") & ":" & (mm Mod 60).ToString("00")
    End Function

    ''' <summary>
    ''' 개발자 셈 — 이 학교 학급으로 채우기와 살피기를 돌려 본 결과를 글로 낸다.
    ''' 이 학교 학급이 적으면 1~6학년 3반씩인 가짜 학교로 셈을 본다.
    ''' </summary>
    Public Function 검증글() As String
        Dim s As New StringBuilder()
        ' 이 학교 시간표를 모은다.
        Dim 학급들 As New List(Of 학급시정)
        For Each kv In SijeongStore.학급목록()
            학급들.Add(SijeongStore.읽기(kv.Item1, kv.Item2, ""))
        Next
        s.AppendLine("이 학교 학급 " & 학급들.Count & "곳")
        ' 학급이 적으면, 1~6학년 3반씩인 가짜 학교로 셈을 본다.
        If 학급들.Count < 6 Then
            s.AppendLine("→ 학급이 적어 1~6학년 3반씩인 가짜 학교로 셈을 봅니다")
            학급들.Clear()
            For 학년 As Integer = 1 To 6
                For 반 As Integer = 1 To 3
                    학급들.Add(학급시정.표준형(학년, 반))
                Next
            Next
        End If
        If 학급들.Count = 0 Then Return s.ToString()
        ' 학년마다·학급마다 — 둘 다 셈한다.
        For Each 학급마다 In {False, True}
            s.AppendLine()
            s.AppendLine("── " & If(학급마다, "학급마다", "학년마다") & " ──")
            Dim 열쇠ary = SijeongBulk.열쇠차례(학급들, 학급마다)
            s.AppendLine("줄 " & 열쇠ary.Count & "개: " & String.Join(" · ", 열쇠ary.Take(20)))
            ' 첫 분 710(11:50), 간격 10분으로 채운다.
            Dim 채우기결과 = SijeongBulk.죽채우기(학급들, 학급마다, 710, 10)
            Dim 값들 = New Dictionary(Of String, Tuple(Of Integer, Integer, Integer))
            For Each k In 열쇠ary
                값들(k) = Tuple.Create(채우기결과(k), 40, -1)        ' (첫분, 급식 40분, 다음 교시 없음)
            Next
            For Each k In 열쇠ary
                Dim 값 = 값들(k)
                s.AppendLine("   " & k.PadRight(8) & " 급식 " & 글(값.Item1) & "~" & 글(값.Item1 + 값.Item2) & "  → 5교시 " & 글(값.Item1 + 값.Item2) & " (저절로)")
            Next
            Dim 알림들 = SijeongBulk.살피기(학급들, 학급마다, 값들)
            s.AppendLine("   알림 " & 알림들.Count & "개")
            For Each 알림 In 알림들
                s.AppendLine("     ⚠ " & 알림)
            Next
            ' 첫 열쇠의 다음 교시를 급식 도중으로 일부러 당겨, 막을것이 잡히는지 본다.
            If 열쇠ary.Count > 0 Then
                ' A next period 10 minutes into a 40-minute lunch must raise a 🔴 alert.
                Dim 첫번째 = 열쇠ary.First()
                값들(첫번째) = Tuple.Create(채우기결과(첫번째), 40, 채우기결과(첫번째) + 10)
                Dim 막힌뒤 = SijeongBulk.살피기(학급들, 학급마다, 값들)
                s.AppendLine("   [일부러 뒤집기] 막을것 = " & If(SijeongBulk.막을것(막힌뒤) = "", "(없음 — 이러면 안 된다)", SijeongBulk.막을것(막힌뒤)))
            End If
        Next
        Return s.ToString()
    End Function

End Module
End Namespace
