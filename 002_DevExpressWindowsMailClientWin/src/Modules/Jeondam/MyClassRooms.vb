Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Jeondam
    '' ── 학급 전담 장소 도우미 ──
    Public Module MyClassRooms

        '' 한 학급의 전담 장소 맵을 만든다. (서버 "전담수업 장소 전조회" 결과)
        ''   map : Tuple(요일 0~4, 교시 0~9) → 장소 문자열
        ''   수업이 없는 칸은 맵에 포함하지 않는다.
        '' hak/ban : 찾는 학급   semHakki : "1학기"/"2학기"   tyear : 연도
        '' excludeJeondam : True면 정본(전담)에 배정된 칸은 학급 장소에서 뺀다 (전담 우선).
        Public Function Load(hak As Integer, ban As Integer, semHakki As String, tyear As String,
                             Optional excludeJeondam As Boolean = True) _
                             As Dictionary(Of Tuple(Of Integer, Integer), String)
            Dim map As New Dictionary(Of Tuple(Of Integer, Integer), String)

            Try
                ' Without the server API nothing is fetched, and the outer Try returns whatever
                ' the map holds so far, so a failure never throws to the caller.
                If Not EduApiClient.UseServerApi() Then Return map

                Dim city As String = (If(AppSettings.gCity, "")).Trim()
                Dim school As String = (If(AppSettings.gSchool, "")).Trim()
                If city = "" OrElse school = "" Then Return map
                ' The school name sent to the server always ends in 초등학교. A name that already has
                ' the suffix is passed through unchanged.
                If Not school.EndsWith("초등학교") Then school = school & "초등학교"

                ' Any value other than "2학기", including Nothing, is treated as 1학기.
                Dim semester As String = If(semHakki = "2학기", "2학기", "1학기")

                ' 전교 자료를 받아 우리반 칸만 골라낸다.
                Dim rows = EduApiClient.TukTotalLoad(city, school, semester)
                If rows Is Nothing Then Return map

                For Each row In rows
                    ' 표기명(subject) + 장소(room)
                    Dim subj As String = If(row.ContainsKey("subject"), If(row("subject"), ""), "").Trim()
                    Dim room As String = If(row.ContainsKey("room"), If(row("room"), ""), "").Trim()
                    ' A row whose room is empty or a lone "." has no place to show.
                    If room = "" OrElse room = "." Then Continue For

                    ' 우리반 칸만
                    If Not 우리반인가(subj, hak, ban) Then Continue For

                    Dim d As Integer = 0, t As Integer = 0
                    Integer.TryParse(If(row.ContainsKey("day"), row("day"), ""), d)
                    Integer.TryParse(If(row.ContainsKey("time"), row("time"), ""), t)
                    If d < 0 OrElse d > 4 OrElse t < 0 OrElse t > 9 Then
                        ' 월~금, 0~9교시 밖의 칸은 표시하지 않는다.
                        Continue For
                    End If

                    Dim k = Tuple.Create(d, t)
                    ' 같은 칸에 여러 행이 겹치면 장소를 이어 붙인다.
                    If map.ContainsKey(k) Then
                        ' This check matches substrings, so a room already inside the joined text
                        ' is not added again. For example, "음악실" then "체육관" gives "음악실·체육관".
                        If Not map(k).Contains(room) Then map(k) = map(k) & "·" & room
                    Else
                        map(k) = room
                    End If
                Next

                ' 정본 안에 전담으로 배정된 칸은 학급 장소에서 제외 (전담 우선)
                If excludeJeondam AndAlso map.Count > 0 Then
                    ' This lookup has its own Try so that a failure here still returns the class
                    ' rooms found above.
                    Try
                        Dim jd = MyClassJeondam.Load(hak, ban, semester, tyear)
                        If jd IsNot Nothing Then
                            For Each k In jd.Keys
                                ' The key is rebuilt from its items. Tuple equality is by value,
                                ' so Remove finds the matching day and period.
                                Dim kk = Tuple.Create(k.Item1, k.Item2)
                                If map.ContainsKey(kk) Then map.Remove(kk)
                            Next
                        End If
                    Catch
                    End Try
                End If
            Catch
            End Try

            Return map
        End Function

        '' 전담수업 자료의 표기명(subject)이 이 학급 칸인지 판정한다.
        ''   허용: "학년-반" / "학년-반반" / "학년학년" / "학년학년전체" / "학년학년반반"
        ''        + gBanName 폴백: 반표기가 현재 학급(gBanName) 반일 때만 이 학급 칸으로 인정한다.
        Public Function 우리반인가(subj As String, hak As Integer, ban As Integer) As Boolean
            ' Spaces are dropped first, so "3 - 2" matches "3-2".
            Dim s As String = (If(subj, "")).Replace(" ", "").Trim()
            If s = "" OrElse hak < 1 Then Return False
            ' For hak=3 and ban=2, the accepted forms are "3-2", "3-2반", "3학년", "3학년전체" and
            ' "3학년2반".
            If s = hak & "-" & ban OrElse s = hak & "-" & ban & "반" Then Return True
            If s = hak & "학년" OrElse s = hak & "학년전체" Then Return True
            If s = hak & "학년" & ban & "반" Then Return True
            ' 폴백: gBanName(현재 학급)의 칸만
            Dim gb As String = (If(AppSettings.gBanName, "")).Replace(" ", "").Trim()
            ' A trailing 반 is cut, so "2반" becomes "2". A lone "반" is kept as it is.
            If gb.EndsWith("반") AndAlso gb.Length > 1 Then gb = gb.Substring(0, gb.Length - 1)
            ' This fallback compares against gBanName instead of the ban argument.
            If gb <> "" AndAlso (s = hak & "-" & gb OrElse s = hak & "-" & gb & "반") Then Return True
            Return False
        End Function

        '' 장소 맵을 한 줄 요약 문자열로 만든다. "월1 음악실 · 화3 체육관"
        Public Function 요약글(map As Dictionary(Of Tuple(Of Integer, Integer), String)) As String
            If map Is Nothing OrElse map.Count = 0 Then Return "없음"
            Dim days As String() = {"월", "화", "수", "목", "금"}
            Dim keys As New List(Of Tuple(Of Integer, Integer))(map.Keys)
            keys.Sort(Function(a, b) If(a.Item1 <> b.Item1, a.Item1.CompareTo(b.Item1), a.Item2.CompareTo(b.Item2)))
            Dim parts As New List(Of String)
            For Each k In keys
                Dim dn As String = If(k.Item1 >= 0 AndAlso k.Item1 < days.Length, days(k.Item1), "?")
                ' Periods are stored 0-based and shown 1-based. For example, key (1,2) becomes
                ' "화3".
                parts.Add(dn & (k.Item2 + 1) & " " & map(k))
            Next
            Return String.Join(" · ", parts)
        End Function

    End Module
End Namespace
