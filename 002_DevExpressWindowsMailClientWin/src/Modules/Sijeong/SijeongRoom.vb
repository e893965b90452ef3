' Works out which special rooms are in use on a given weekday, and at what times, for the current
' city, school, year and semester. Room names and their seat counts are loaded once from the
' server API, or from the local database if the API gives none, and are kept until 캐시비우기. 그날쓰임
' turns teacher plans and the total timetable into 쓰임 entries with start and end times and keeps
' them in a 90-second cache keyed by weekday and semester. 방하루, 겹친것들 and 판정차이 all read that cached
' list to build a room's timeline, list clashes, and compare two ways of judging a clash.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Sijeong
    Public Module SijeongRoom

        ''' <summary>
        ''' 교사 시간표를 읽는게 sqlite 더 부하가 큼... 캐시함...
        ''' </summary>
        Private Const 캐시초 As Integer = 90
        ''' <summary>
        ''' The latest 그날쓰임 result and its key. It is checked after the dictionary cache, so it can
        ''' still answer after the dictionary has expired.
        ''' </summary>
        Private _캐시요일 As Integer = -1
        Private _캐시학기 As String = ""
        Private _캐시 As List(Of 쓰임) = Nothing
        ''' <summary>
        ''' Keyed as "weekday|semester", for example "2|1학기". The whole dictionary is cleared once
        ''' more than 캐시초 seconds have passed since _캐시때.
        ''' </summary>
        Private ReadOnly _캐시들 As New Dictionary(Of String, List(Of 쓰임))
        Private _캐시때 As Date = Date.MinValue
        Private _방목록 As List(Of String) = Nothing
        ''' <summary>
        ''' Trimmed room name mapped to how many classes may use it at once. The first source to
        ''' list a name wins, and the stored value is never below 1.
        ''' </summary>
        Private ReadOnly _방자리 As New Dictionary(Of String, Integer)

        ''' <summary>
        ''' Resets the room list and both timetable caches so that the next call reloads them. _캐시때
        ''' is left alone.
        ''' </summary>
        Public Sub 캐시비우기()
            _캐시요일 = -1
            _캐시 = Nothing
            _방목록 = Nothing
            Try
                _캐시들.Clear()
                _방자리.Clear()
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Loads the room list first if needed. An unknown or empty name gives 1.
        ''' </summary>
        Public Function 방자리수(방 As String) As Integer
            If _방목록 Is Nothing Then 방이름들()
            Dim n As Integer = 0
            If _방자리.TryGetValue((If(방, "")).Trim(), n) Then Return Math.Max(1, n)
            Return 1
        End Function

        ''' <summary>
        ''' Returns the cached list, even an empty one, until 캐시비우기 is called. The server API is
        ''' tried first, and the database table is read only if the API produced no names.
        ''' </summary>
        Public Function 방이름들() As List(Of String)
            If _방목록 IsNot Nothing Then Return _방목록
            Dim L As New List(Of String)

            Dim 시 = If(AppSettings.gCity, "")
            Dim 학교 = If(AppSettings.gSchool, "")
            Try
                If EduApiClient.UseServerApi() Then
                    Dim 방들 = EduApiClient.TukClassLoad(시, 학교)
                    If 방들 IsNot Nothing Then
                        For Each d In 방들
                            Dim nm = (If(d("name"), "")).Trim()
                            If nm = "" Then Continue For
                            Dim cnt = 1
                            ' A missing or unparsable count leaves cnt at 1 or sets it to 0, and
                            ' Math.Max then raises it to 1.
                            If d.ContainsKey("count") Then Integer.TryParse(If(d("count"), "1"), cnt)
                            If Not _방자리.ContainsKey(nm) Then _방자리(nm) = Math.Max(1, cnt)
                            If Not L.Contains(nm) Then L.Add(nm)
                        Next
                    End If
                End If
            Catch
            End Try

            If L.Count = 0 Then
                Try
                    Dim dt = EasyEduDb.Get학교특별실상세()
                    For Each r As DataRow In dt.Rows
                        Dim nm = (If(r("이름"), "")).ToString().Trim()
                        If nm = "" Then Continue For
                        Dim cnt As Integer = 1
                        Try
                            ' If TryParse fails, cnt becomes 0, which is stored as 1.
                            Integer.TryParse(r("동시사용").ToString(), cnt)
                        Catch
                        End Try
                        If Not _방자리.ContainsKey(nm) Then _방자리(nm) = Math.Max(1, cnt)
                        If Not L.Contains(nm) Then L.Add(nm)
                    Next
                Catch
                End Try
            End If
            _방목록 = L

            Return L
        End Function

        ''' <summary>
        ''' Parses a grade and class from text such as "3학년 2반". That becomes "3- 2", the digit runs
        ''' 3 and 2 are collected, and the result is (3,2). Fewer than two numbers, or a first
        ''' number outside 1–6 (for example "7-1"), gives (0,0).
        ''' </summary>
        Public Function 학반읽기(s As String) As Tuple(Of Integer, Integer)
            Try
                Dim v = (If(s, "")).Trim()
                If v = "" Then Return Tuple.Create(0, 0)
                v = v.Replace("학년", "-").Replace("반", "")
                Dim nums As New List(Of Integer)
                Dim cur = ""
                For Each ch In v
                    If Char.IsDigit(ch) Then
                        cur &= ch
                    ElseIf cur <> "" Then
                        nums.Add(Integer.Parse(cur)) : cur = ""
                    End If
                Next
                If cur <> "" Then nums.Add(Integer.Parse(cur))
                If nums.Count >= 2 AndAlso nums(0) >= 1 AndAlso nums(0) <= 6 Then Return Tuple.Create(nums(0), nums(1))
            Catch
            End Try
            Return Tuple.Create(0, 0)
        End Function

        ''' <summary>
        ''' Builds the day's room uses only when the server API is enabled; otherwise the list stays
        ''' empty. An empty hakki falls back to AppSettings.gHakki, then to "1학기". The same list
        ''' object is stored in both caches and returned.
        ''' </summary>
        Public Function 그날쓰임(요일 As Integer, Optional hakki As String = "") As List(Of 쓰임)
            Dim 학기 = If(hakki <> "", hakki, If(AppSettings.gHakki, "1학기"))
            Try
                ' _캐시때 starts at Date.MinValue, so the first call always clears the cache and
                ' starts the clock.
                If (Date.Now - _캐시때).TotalSeconds > 캐시초 Then _캐시들.Clear() : _캐시 = Nothing : _캐시때 = Date.Now
                Dim hit As List(Of 쓰임) = Nothing
                If _캐시들.TryGetValue(요일 & "|" & 학기, hit) AndAlso hit IsNot Nothing Then Return hit
            Catch
            End Try
            If _캐시 IsNot Nothing AndAlso _캐시요일 = 요일 AndAlso _캐시학기 = 학기 Then Return _캐시
            Dim L As New List(Of 쓰임)

            Dim 시 = If(AppSettings.gCity, "")
            Dim 학교 = If(AppSettings.gSchool, "")
            Dim 년도 = AppSettings.gYear
            If EduApiClient.UseServerApi() Then
                Try
                    Dim ts = EduApiClient.TukTeacherLoad(시, 학교, 년도)
                    If ts IsNot Nothing Then
                        For Each t In ts
                            Dim tid = (If(t("id"), "")).Trim()
                            If tid = "" Then Continue For
                            ' Each teacher's plan is fetched separately, so the cost grows with
                            ' the number of teachers. That is why the result is cached.
                            Dim pl = EduApiClient.TukPlanLoad(시, 학교, 년도, 학기, tid)
                            If pl Is Nothing Then Continue For
                            For Each r In pl
                                Dim rm = (If(r("room"), "")).Trim()
                                ' "." marks a plan row with no room.
                                If rm = "" OrElse rm = "." Then Continue For
                                Dim dy = CInt(Val(If(r("day"), "0")))
                                If dy <> 요일 Then Continue For
                                ' The time field counts from 0, so "0" becomes 교시 1.
                                Dim jy = CInt(Val(If(r("time"), "0"))) + 1
                                Dim gr = CInt(Val((If(r("grade"), "0")).Replace("학년", "")))
                                Dim bn = CInt(Val((If(r("cls"), "0")).Replace("반", "")))
                                If gr < 1 OrElse bn < 1 Then Continue For
                                ' Teacher-plan rows are named "grade-class", for example "3-2",
                                ' and marked 전담.
                                L.Add(New 쓰임 With {.방 = rm, .요일 = dy, .교시 = jy, .학년 = gr, .반 = bn, .이름 = CStr(gr) & "-" & CStr(bn), .전담 = True})
                            Next
                        Next
                    End If
                Catch
                End Try

                Try
                    Dim tot = EduApiClient.TukTotalLoad(시, 학교, 학기)
                    If tot IsNot Nothing Then
                        For Each r In tot
                            Dim dy = CInt(Val(If(r("day"), "0")))
                            If dy <> 요일 Then Continue For
                            Dim rm = (If(r("room"), "")).Trim()
                            If rm = "" Then Continue For
                            Dim subj = (If(r("subject"), "")).Trim()
                            ' The grade and class come from the subject text. If it does not
                            ' parse, they stay 0, and the times are later taken from the app's own
                            ' grade and class.
                            Dim hb = 학반읽기(subj)
                            L.Add(New 쓰임 With {.방 = rm, .요일 = dy, .교시 = CInt(Val(If(r("time"), "0"))) + 1, .학년 = hb.Item1, .반 = hb.Item2, .이름 = If(subj = "", "쓰임", subj), .전담 = False})
                        Next
                    End If
                Catch
                End Try
            End If

            For Each u In L
                ' Times are looked up through the entry's own class where it is known. If the
                ' start is still negative, the lookup falls back to AppSettings' grade and class,
                ' each raised to at least 1.
                If u.학년 >= 1 AndAlso u.반 >= 1 Then
                    Dim x = SijeongStore.교시시각(u.학년, u.반, u.교시, "")
                    u.시작 = x.Item1 : u.끝 = x.Item2
                End If
                If u.시작 < 0 Then
                    Dim x = SijeongStore.교시시각(Math.Max(1, AppSettings.gHaknyun), Math.Max(1, AppSettings.gBan), u.교시, "")
                    u.시작 = x.Item1 : u.끝 = x.Item2
                End If
            Next
            ' Drops entries without a positive span and sorts by start. The later methods rely on
            ' this order.
            L = L.Where(Function(u) u.시작 >= 0 AndAlso u.끝 > u.시작).OrderBy(Function(u) u.시작).ToList()
            _캐시 = L : _캐시요일 = 요일 : _캐시학기 = 학기
            Try
                ' When the dictionary is empty, the 90-second window restarts from this first
                ' stored entry.
                If _캐시들.Count = 0 Then _캐시때 = Date.Now
                _캐시들(요일 & "|" & 학기) = L
            Catch
            End Try
            Return L
        End Function

        ''' <summary>
        ''' Fills 처음..마지막 with the room's uses plus unnamed gaps. For example, with 처음=540, 마지막=600,
        ''' A 550–570 and B 560–580, the result is gap 540–550, A 550–570, B 570–580 flagged as
        ''' overlap (B is clipped to start at 570), then gap 580–600.
        ''' </summary>
        Public Function 방하루(방 As String, 요일 As Integer, 처음 As Integer, 마지막 As Integer, Optional hakki As String = "") As List(Of Tuple(Of String, Integer, Integer, Boolean))
            Dim L As New List(Of Tuple(Of String, Integer, Integer, Boolean))
            Dim uu = (그날쓰임(요일, hakki).Where(Function(u) u.방 = 방).OrderBy(Function(u) u.시작)).ToList()
            Dim cur = 처음
            For Each u In uu
                Dim 겹침 = u.시작 < cur
                Dim ss = Math.Max(u.시작, cur)
                ' Skips a use that ends before the cursor, such as one lying wholly inside an
                ' earlier use.
                If ss >= u.끝 Then Continue For
                If ss > cur Then L.Add(Tuple.Create("", cur, ss, False))
                L.Add(Tuple.Create(u.이름, ss, u.끝, 겹침))
                cur = u.끝
            Next
            If cur < 마지막 Then L.Add(Tuple.Create("", cur, 마지막, False))
            Return L
        End Function

        ''' <summary>
        ''' Returns each same-room pair once. Intervals that only touch, where one ends exactly when
        ''' the next starts, are not counted.
        ''' </summary>
        Public Function 겹친것들(요일 As Integer, Optional hakki As String = "") As List(Of Tuple(Of 쓰임, 쓰임))
            Dim L As New List(Of Tuple(Of 쓰임, 쓰임))
            Dim uu = 그날쓰임(요일, hakki)
            For i = 0 To uu.Count - 1
                For j = i + 1 To uu.Count - 1
                    If uu(i).방 <> uu(j).방 Then Continue For
                    If uu(i).시작 < uu(j).끝 AndAlso uu(j).시작 < uu(i).끝 Then L.Add(Tuple.Create(uu(i), uu(j)))
                Next
            Next
            Return L
        End Function

        ''' <summary>
        ''' Compares "same 교시" with "times overlap" for every same-room pair. A pair is reported
        ''' only when the two tests disagree: 헛경고 when the periods match but the times do not
        ''' overlap, and 🔴놓침 when the times overlap under different periods.
        ''' </summary>
        Public Function 판정차이(요일 As Integer, Optional hakki As String = "") As List(Of String)
            Dim L As New List(Of String)
            Dim uu = 그날쓰임(요일, hakki)
            For i = 0 To uu.Count - 1
                For j = i + 1 To uu.Count - 1
                    Dim a = uu(i) : Dim b = uu(j)
                    If a.방 <> b.방 Then Continue For
                    Dim e = (a.교시 = b.교시)
                    Dim g = (a.시작 < b.끝 AndAlso b.시작 < a.끝)
                    If e = g Then Continue For
                    Dim msg = a.방 & "  " & a.이름 & " " & a.교시 & "교시(" & 학급시정.보기(학급시정.시각(a.시작)) & ")  ↔  " & b.이름 & " " & b.교시 & "교시(" & 학급시정.보기(학급시정.시각(b.시작)) & ")"
                    L.Add(If(e AndAlso Not g, "헛경고  ", "🔴놓침  ") & msg)
                Next
            Next
            Return L
        End Function

        ''' <summary>
        ''' One room use on one weekday. 시작 and 끝 stay -1 until a time is resolved, and 전담 is True
        ''' only for rows taken from teacher plans.
        ''' </summary>
        Public Class 쓰임
            Public 방 As String = ""
            Public 요일 As Integer = 0
            Public 교시 As Integer = 0
            Public 학년 As Integer = 0
            Public 반 As Integer = 0
            Public 이름 As String = ""
            Public 전담 As Boolean = False
            Public 시작 As Integer = -1
            Public 끝 As Integer = -1
        End Class

    End Module
End Namespace
