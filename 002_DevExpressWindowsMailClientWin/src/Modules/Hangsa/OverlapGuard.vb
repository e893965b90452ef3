' Decides whether a planned item (a 비교과, 학교행사, 학년행사 or 고정시간 entry) may occupy a date and a period
' range. The result is either one no-class-day reason or the list of stored rows already holding
' that slot. 달력읽기 loads one grade's calendar into module fields, and 수업없는사유 reads those fields; 검사
' calls 수업없는사유 first and, only on a class day, asks 봐야할상대 which kinds block the item and gathers
' their clashing rows through 상대찾기. 빈교시 and 막음안내 build a refusal text with free periods from the
' same pieces. 전수점검 and 전수점검_학교행사 replay 검사 over stored rows, passing row keys so a row is not
' reported against itself.
Option Strict On
Option Explicit On

Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules.Hangsa
    ''' <summary>
    ''' 겹침 검사의 공용엔진 (모듈).
    ''' "같은 날·같은 교시에서, 이 대상이 동시에 둘 이상 들어가려 하면" 막아야 한다는
    ''' 딱 하나의 일을, 어디서 짓든 이 한 곳에서만 판단한다.
    ''' </summary>
    Public Module OverlapGuard

        ''' <summary>들어가려 하는 것의 종류. 학년행사·고정시간·비교과는 서로 막는다(학교행사는 따로).</summary>
        Public Enum 종류
            비교과 = 0
            학교행사 = 1
            학년행사 = 2
            고정시간 = 3
        End Enum

        ''' <summary>걸린 것 하나 — 어느 쪽 일이 막고 있는지 적는다.</summary>
        Public Class 걸림
            ''' <summary>
            ''' 검사 sets "수업없는날" and 상대찾기 sets "겹침"; 한줄, 막음안내 and 전수점검_학교행사 compare this exact text,
            ''' so changing a value means changing those comparisons too.
            ''' </summary>
            Public Property 갈래 As String = ""    ' "수업없는날" / "겹침"
            Public Property 사유 As String = ""    ' 달력사유 / 겹침 대상(학년행사 등)
            Public Property 상대 As String = ""    ' 막고 있는 행사이름
            Public Property 담당 As String = ""    ' 비교과이면 부서명
            Public Property 주제 As String = ""
            Public Property 날짜 As Date
            ''' <summary>
            ''' 0 means no period is known; 한줄 then leaves the period out and 막음안내 prints 종일
            ''' instead.
            ''' </summary>
            Public Property 교시 As Integer         ' 걸린 교시(있으면)
            Public Property 대상 As String = ""    ' "1학년" 같은 표기

            ''' <summary>푯말·표에 바로 쓰는 한 줄.</summary>
            Public Function 한줄() As String
                ' The date prefix is month.day plus the one-letter weekday, for example "3.4(월)"
                ' for a Monday, the fourth of March.
                Dim 날 = 날짜.ToString("M.d") & "(" & 요일한글(날짜) & ")"
                If 갈래 = "수업없는날" Then
                    Return 날 & " " & If(교시 > 0, 교시 & "교시 ", "") & "— 수업이 없는 날입니다 (" & 사유 & ")"
                End If
                ' The separator is added only when 담당 is present, so a 비교과 hit reads like "담당 ·
                ' 1학년 2반", while other hits show only the 대상 text.
                Dim 출처 = If(담당 <> "", 담당 & " · ", "") & If(대상 <> "", 대상, "")
                ' With 교시 3, 사유 "학년행사", 상대 "체육대회" and no 주제 or 출처, the text after the date prefix
                ' is "3교시 — 학년행사 「체육대회」".
                Return 날 & " " & If(교시 > 0, 교시 & "교시 ", "") & "— " & 사유 & " 「" & 상대 & "」" &
                       If(주제 <> "", " : " & 주제, "") & If(출처 <> "", " (" & 출처 & ")", "")
            End Function
        End Class

        ' ----- 달력(학사일정) 읽어오는 일 -----
        Private _시업식 As Date
        ''' <summary>
        ''' A term-boundary date stays Nothing (Date.MinValue) when the calendar has no such item,
        ''' and 수업없는사유 skips any check whose boundary is MinValue.
        ''' </summary>
        Private _여름방학식 As Date
        Private _여름개학식 As Date
        Private _겨울방학식 As Date
        Private _겨울개학식 As Date
        Private _종업식 As Date
        ''' <summary>
        ''' The grade the cached calendar belongs to; -1 means nothing is loaded yet, so the first
        ''' 달력읽기 call always reads.
        ''' </summary>
        Private _달력학년 As Integer = -1
        ''' <summary>
        ''' Holiday date to holiday name; when a date appears twice, the first name read is kept.
        ''' </summary>
        Private ReadOnly _휴일 As New Dictionary(Of Date, String)
        ''' <summary>
        ''' Saturdays carrying any school or grade event; 수업없는사유 treats these Saturdays as class
        ''' days.
        ''' </summary>
        Private _토요행사 As New HashSet(Of Date)
        ''' <summary>
        ''' Dates of rows whose 적용과목 is "행사일", mapped to the event name; 수업없는사유 reports these dates
        ''' as no-class days.
        ''' </summary>
        Private ReadOnly _행사일 As New Dictionary(Of Date, String)

        ''' <summary>날짜 글을 읽는다 — yyyy-MM-dd, yyyyMMdd, 점·빗금 꼴을 받는다.</summary>
        Public Function 날짜읽기(raw As String, ByRef d As Date) As Boolean
            ' A null input is treated like an empty one and returns False without touching d.
            Dim t = If(raw, "").Trim()
            If t = "" Then Return False
            ' The first attempt uses the current culture's parser; any time part is dropped so
            ' dates compare as whole days.
            If Date.TryParse(t, d) Then
                d = d.Date
                Return True
            End If
            ' Digit fallback: with eight or more digits, digits 1–4 are the year, 5–6 the month
            ' and 7–8 the day, so yyyyMMdd or a dotted form with two-digit parts both work. Digits
            ' beyond eight, such as a time, are ignored.
            Dim s = New String(t.Where(AddressOf Char.IsDigit).ToArray())
            If s.Length >= 8 Then
                Dim y As Integer = 0, m As Integer = 0, dd As Integer = 0
                If Integer.TryParse(s.Substring(0, 4), y) AndAlso Integer.TryParse(s.Substring(4, 2), m) AndAlso Integer.TryParse(s.Substring(6, 2), dd) Then
                    ' Impossible parts such as month 13 or day 32 make the Date constructor throw;
                    ' that is caught and the last attempt still runs.
                    Try
                        d = New Date(y, m, dd)
                        Return True
                    Catch
                    End Try
                End If
            End If
            ' Last attempt: dots and slashes become hyphens and edge hyphens are trimmed, so a
            ' form like "y.M.d." is tried as "y-M-d".
            Dim dashed = t.Replace("."c, "-"c).Replace("/"c, "-"c).Trim("-"c)
            If Date.TryParse(dashed, d) Then
                d = d.Date
                Return True
            End If
            Return False
        End Function

        ''' <summary>요일 한 글자(월/화/…) — 오류 문장에 날짜와 같이 보여준다.</summary>
        Public Function 요일한글(d As Date) As String
            ' Sunday is the only value reaching Case Else.
            Select Case d.DayOfWeek
                Case DayOfWeek.Monday : Return "월"
                Case DayOfWeek.Tuesday : Return "화"
                Case DayOfWeek.Wednesday : Return "수"
                Case DayOfWeek.Thursday : Return "목"
                Case DayOfWeek.Friday : Return "금"
                Case DayOfWeek.Saturday : Return "토"
                Case Else : Return "일"
            End Select
        End Function

        ''' <summary>교시 칸 글('1'·'1교시'·'7') → 번호 (0=알 수 없음).</summary>
        Public Function 교시읽기(raw As String) As Integer
            ' "3교시" and "3" both give 3; text that is not a whole number gives 0, and 교시겹침 treats
            ' 0 as overlapping every period.
            Dim s = If(raw, "").Trim().Replace("교시", "").Trim()
            Dim n As Integer = 0
            Integer.TryParse(s, n)
            Return n
        End Function

        ''' <summary>그 일의 날짜를 '요일을 중심으로' 다른 학년도로 옮긴다. 해를 옮기고 나서 요일을 맞추고, 모자란 만큼(±3)만 고치므로 학년도의 첫머리·끝머리가 벗어나지 않는다. shift는 옮길 해 수.</summary>
        Public Function 요일중심해옮김(d As Date, shift As Integer, 학년도 As Integer) As Date
            ' With shift 0 the date is returned unchanged. Otherwise AddYears keeps the month and
            ' day, turning 29 February into 28 February in a non-leap target year.
            If shift = 0 Then Return d
            Dim nd = d.AddYears(shift)
            ' 요일 순서는 7일을 주기로 돈다 — (원래−옮긴) 차이를 이 주기로 접는다(월→월이면 0).
            Dim diff As Integer = CInt(d.DayOfWeek) - CInt(nd.DayOfWeek)
            ' The folded difference lies in -3..3. Example: the original is a Monday (1) and the
            ' moved date a Wednesday (3), so diff is -2 and the result steps back to Monday. For a
            ' Saturday (6) landing on a Monday (1), diff 5 folds to -2, giving the Saturday
            ' before.
            If diff > 3 Then diff -= 7
            If diff < -3 Then diff += 7
            nd = nd.AddDays(diff)
            Try
                ' The school year runs from 1 March of 학년도 to the last day of the next February.
                ' Example: the original is 1 March, a Saturday, and the moved 1 March is a Monday,
                ' so diff -2 lands on 27 February; the March rule then adds 7 days, giving 6
                ' March, a Saturday. A 학년도 that cannot form a date throws here, and the week
                ' correction is then skipped.
                Dim 시 = New Date(학년도, 3, 1)
                Dim 끝 = 시.AddYears(1).AddDays(-1)
                If d.Month = 3 AndAlso nd < 시 Then nd = nd.AddDays(7)
                If d.Month = 2 AndAlso nd > 끝 Then nd = nd.AddDays(-7)
            Catch
            End Try
            Return nd
        End Function

        ''' <summary>교시 칸 글('1'·'7') → '1교시'·'7교시' 모양. 숫자가 아니면 그대로 둔다.</summary>
        Public Function 교시꼴(raw As String) As String
            ' An empty or whitespace input returns "".
            Dim t = If(raw, "").Trim()
            If t = "" Then Return t
            Dim n As Integer = 0
            ' "7" becomes "7교시"; "0", "-1" and "3교시" are not positive integers and are returned as
            ' typed.
            If Integer.TryParse(t, n) AndAlso n >= 1 Then Return n & "교시"
            Return t
        End Function

        ''' <summary>달력 자료를 읽는다 — 공휴일·학기 경계·토요일 행사·행사일. 같은 학년이면 강제가 아닌 한 다시 읽지 않는다.</summary>
        Public Sub 달력읽기(학년 As Integer, Optional 강제 As Boolean = False)
            ' Only one grade is cached, so calls that alternate between grades reload on every
            ' switch.
            If Not 강제 AndAlso _달력학년 = 학년 Then Return
            _달력학년 = 학년
            _휴일.Clear()
            _토요행사.Clear()
            ' The boundaries are reset so an item missing from the new grade's calendar does not
            ' keep the previous grade's date.
            _시업식 = Nothing
            _여름방학식 = Nothing
            _여름개학식 = Nothing
            _겨울방학식 = Nothing
            _겨울개학식 = Nothing
            _종업식 = Nothing

            ' 1) 공휴일.
            Try
                ' A failure while reading holidays keeps what was added before it, and the later
                ' steps still run.
                Dim 휴 = EasyEduDb.Get공휴일(학년)
                If 휴 IsNot Nothing Then
                    For Each r As DataRow In 휴.Rows
                        Dim d As Date
                        If Not 날짜읽기(칸(r, "날짜"), d) Then Continue For
                        Dim 이름 = 칸(r, "휴일명")
                        If 이름 = "" Then Continue For
                        If Not _휴일.ContainsKey(d) Then _휴일(d) = 이름
                    Next
                End If
            Catch
            End Try

            ' 2) 학사일정 — 그 학년, 없으면 0·1학년 자료에서 시업·방학·개학·종업식 날을 읽는다.
            Dim 사자료 As DataTable = Nothing
            ' The first lookup that yields rows wins, in the order this grade, then 0, then 1; a
            ' lookup that throws simply moves on to the next.
            For Each 조회 In New Integer() {학년, 0, 1}
                Try
                    Dim ts = EasyEduDb.Get학사일정(조회)
                    If ts IsNot Nothing AndAlso ts.Rows.Count > 0 Then
                        사자료 = ts
                        Exit For
                    End If
                Catch
                End Try
            Next
            If 사자료 IsNot Nothing Then
                For Each r As DataRow In 사자료.Rows
                    Dim d As Date
                    If Not 날짜읽기(칸(r, "날짜"), d) Then Continue For
                    ' Items are matched by exact trimmed name; when an item appears twice, the
                    ' later row overwrites the earlier one, and other names are ignored.
                    Select Case 칸(r, "항목명").Trim
                        Case "시업식" : _시업식 = d
                        Case "여름방학식" : _여름방학식 = d
                        Case "여름개학식" : _여름개학식 = d
                        Case "겨울방학식" : _겨울방학식 = d
                        Case "겨울개학식" : _겨울개학식 = d
                        Case "종업식" : _종업식 = d
                    End Select
                Next
            End If

            ' 3) 학교행사·학년행사 — 토요일 행사와 행사일.
            _행사일.Clear()
            Try
                ' School events come first and grade events second; an exception in either leaves
                ' the remaining rows unread, with whatever was collected kept.
                For Each 행사자료 In New DataTable() {EasyEduDb.Get학교행사(), EasyEduDb.Get학년행사(학년)}
                    If 행사자료 Is Nothing Then Continue For
                    For Each r As DataRow In 행사자료.Rows
                        Dim d As Date
                        If Not 날짜읽기(칸(r, "날짜"), d) Then Continue For
                        ' Every dated Saturday row counts, and school-event rows here are not
                        ' filtered by 학교행사적용.
                        If d.DayOfWeek = DayOfWeek.Saturday Then _토요행사.Add(d)
                        If 칸(r, "적용과목").Trim = "행사일" Then
                            Dim 내용 = 칸(r, "행사명").Trim
                            ' An empty event name becomes "행사일", so the reason built by 수업없는사유
                            ' always has text after its prefix.
                            If Not _행사일.ContainsKey(d) Then _행사일(d) = If(내용 = "", "행사일", 내용)
                        End If
                    Next
                Next
            Catch
            End Try
        End Sub

        ''' <summary>그 학년에서 '수업이 없는 날'의 사유. 없으면 빈문자열.</summary>
        Public Function 수업없는사유(학년 As Integer, d As Date) As String
            달력읽기(학년, False)
            ' The first matching rule wins, in this order. For example, a holiday inside summer
            ' break reports the holiday name. The comparisons are strict: the 시업식, 방학식, 개학식 and
            ' 종업식 days themselves count as class days.
            d = d.Date
            If d.DayOfWeek = DayOfWeek.Sunday Then Return "일요일"
            If d.DayOfWeek = DayOfWeek.Saturday AndAlso Not _토요행사.Contains(d) Then Return "토요일"
            If _휴일.ContainsKey(d) Then Return _휴일(d)
            ' 전수점검_학교행사 tests this "행사일" prefix with StartsWith, and 우선순위 and 갈래이름 look for it
            ' with Contains.
            If _행사일.ContainsKey(d) Then Return "행사일 · " & _행사일(d)
            If _시업식 > Date.MinValue AndAlso d < _시업식 Then Return "학기 시작 전"
            If _종업식 > Date.MinValue AndAlso d > _종업식 Then Return "종업식 이후"
            If _여름방학식 > Date.MinValue AndAlso _여름개학식 > Date.MinValue AndAlso d > _여름방학식 AndAlso d < _여름개학식 Then Return "여름방학"
            If _겨울방학식 > Date.MinValue AndAlso _겨울개학식 > Date.MinValue AndAlso d > _겨울방학식 AndAlso d < _겨울개학식 Then Return "겨울방학"
            Return ""
        End Function

        ' ----- 표준 겹침판정 -----

        ''' <summary>두 일의 대상(학년·반)이 겹치는가. 학년이 다르면 겹치지 않고, 같은 학년에서 어느 한 쪽이 전체(반=0)이면 겹친다.</summary>
        Public Function 대상겹침(학년A As Integer, 반A As Integer, 학년B As Integer, 반B As Integer) As Boolean
            ' Examples: grade 1 whole (반 0) against 1학년 3반 overlaps; 1학년 2반 against 1학년 3반 does
            ' not; 1학년 2반 against 2학년 2반 does not.
            If 학년A <> 학년B Then Return False
            If 반A = 0 OrElse 반B = 0 Then Return True
            Return 반A = 반B
        End Function

        ''' <summary>두 교시 구간이 겹치는가. 한쪽이 알 수 없음(0)이면 겹친다고 본다.</summary>
        Public Function 교시겹침(시작A As Integer, 끝A As Integer, 시작B As Integer, 끝B As Integer) As Boolean
            ' A start of 0 or below on either side means unknown, and unknown always overlaps.
            If 시작A <= 0 OrElse 시작B <= 0 Then Return True
            ' An end before its start, including an unknown end of 0, collapses the range to the
            ' single start period. Example: 2–4 against 4–5 overlaps at period 4, 2–3 against 4–0
            ' does not, and 3–0 is read as 3–3.
            If 끝A < 시작A Then 끝A = 시작A
            If 끝B < 시작B Then 끝B = 시작B
            Return 시작A <= 끝B AndAlso 시작B <= 끝A
        End Function

        ''' <summary>들어가려 하는 것의 종류마다 서로 막아야 하는 상대들. 학교행사는 학교행사끼리만 본다.</summary>
        Public Function 봐야할상대(넣는것 As 종류) As 종류()
            ' The pairs are symmetric among 비교과, 학년행사 and 고정시간, so whichever of two clashing items
            ' is placed second, the other is found.
            Select Case 넣는것
                Case 종류.고정시간 : Return New 종류() {종류.비교과, 종류.학년행사}
                Case 종류.학년행사 : Return New 종류() {종류.비교과, 종류.고정시간}
                Case 종류.비교과 : Return New 종류() {종류.학년행사, 종류.고정시간}
                Case 종류.학교행사 : Return New 종류() {종류.학교행사}
                Case Else : Return New 종류() {}
            End Select
        End Function

        ''' <summary>본함수 — 수업이 없는 날이면 그것 하나를, 아니면 같은 날·같은 교시 칸에 이미 차지한 일들을 돌려준다.
        ''' <para>나자신키로 자기 자신의 행은 건너뛴다(키 모양은 호출부가 정한다).</para>
        ''' </summary>
        Public Function 검사(넣는것 As 종류, d As Date, 시작교시 As Integer, 끝교시 As Integer, 학년 As Integer, 반 As Integer, Optional 나자신키 As String = "") As List(Of 걸림)
            Dim out As New List(Of 걸림)
            d = d.Date
            ' 첫 관문 — 수업이 없는 날이면 그 날엔 겹침도 따질 수 없다.
            Dim 사유 = 수업없는사유(학년, d)
            If 사유 <> "" Then
                out.Add(New 걸림 With {.갈래 = "수업없는날", .사유 = 사유, .날짜 = d, .교시 = 시작교시, .대상 = 대상표기(학년, 반)})
                Return out
            End If
            ' Hits are concatenated in the order 봐야할상대 lists the kinds. Only the 학교행사 and 고정시간
            ' searches compare 나자신키.
            For Each 상대 In 봐야할상대(넣는것)
                out.AddRange(상대찾기(상대, d, 시작교시, 끝교시, 학년, 반, 나자신키))
            Next
            Return out
        End Function

        ''' <summary>그 학년 그 날의 빈 교시들(1~마지막교시) — 봐야할 상대들 모두가 차지하지 않은 교시. 막을 때 권하는 답을 짓는 데 쓴다.</summary>
        Public Function 빈교시(넣는것 As 종류, d As Date, 학년 As Integer, 반 As Integer, Optional 마지막교시 As Integer = 6) As List(Of Integer)
            ' Each period from 1 to 마지막교시 is tested as a one-period range with no self key, so the
            ' caller's own stored row counts as occupying its period. A blocking row with an
            ' unknown start fills every period, because 교시겹침 treats unknown as overlapping. A
            ' 마지막교시 below 1 gives an empty list.
            Dim out As New List(Of Integer)
            If 수업없는사유(학년, d) <> "" Then Return out ' 수업 없는 날엔 빈 자리도 없다
            For 교 As Integer = 1 To 마지막교시
                Dim 들어참 As Boolean = False
                For Each 상대 In 봐야할상대(넣는것)
                    If 상대찾기(상대, d, 교, 교, 학년, 반, "").Count > 0 Then
                        들어참 = True
                        Exit For
                    End If
                Next
                If Not 들어참 Then out.Add(교)
            Next
            Return out
        End Function

        ''' <summary>막을 때 쓰는 문장 — 어긴 자리와 이유를 날짜·교시·요일과 같이 대고, 이 날의 빈 교시를 덧붙인다.</summary>
        Public Function 막음안내(걸린것 As List(Of 걸림), 넣는것 As 종류, d As Date, 학년 As Integer, 반 As Integer) As String
            ' A null or empty list gives "".
            If 걸린것 Is Nothing OrElse 걸린것.Count = 0 Then Return ""
            Dim sb As New StringBuilder
            ' Only the first entry needs checking, because 검사 returns a no-class entry on its own.
            If 걸린것(0).갈래 = "수업없는날" Then
                sb.AppendLine(d.ToString("M월 d일") & "(" & 요일한글(d) & ")은 " & 걸린것(0).사유 & "이라 수업이 없습니다 — 다른 날짜를 골라 주세요.")
                Return sb.ToString
            End If
            sb.AppendLine("그 자리에는 이미 다른 일정이 있습니다.")
            sb.AppendLine()
            For Each x In 걸린것
                ' Each hit becomes one indented line: date, weekday, period (or 종일 when 교시 is 0),
                ' kind, name and optional 주제.
                sb.AppendLine("  " & x.날짜.ToString("M.d") & "(" & 요일한글(x.날짜) & ") " & If(x.교시 > 0, x.교시 & "교시", "종일") & " · " & x.사유 & " 「" & x.상대 & "」" & If(x.주제 <> "", " : " & x.주제, ""))
            Next
            ' Free periods here are always looked for among periods 1–6.
            Dim 빈 = 빈교시(넣는것, d, 학년, 반, 6)
            sb.AppendLine()
            If 빈.Count > 0 Then
                sb.AppendLine("이 날 빈 교시 : " & String.Join(" · ", 빈.Select(Function(p) p & "교시")))
            Else
                sb.AppendLine("이 날은 빈 교시가 없습니다 — 다른 날짜를 골라 주세요.")
            End If
            Return sb.ToString
        End Function

        ''' <summary>대상 표기 — "1학년 2반" / "1학년 전체" / "".</summary>
        Public Function 대상표기(학년 As Integer, 반 As Integer) As String
            ' A grade of 0 or below gives ""; 반 0 gives "1학년 전체" style text and 반 2 gives "1학년
            ' 2반".
            If 학년 <= 0 Then Return ""
            Return 학년 & "학년" & If(반 > 0, " " & 반 & "반", " 전체")
        End Function

        ''' <summary>겹치는 상대를 찾아 모은다 — 같은 날·같은 교시 칸에 이미 차지한 일. (나자신키가 같은 행은 건너뛴다.)</summary>
        Private Function 상대찾기(상대 As 종류, d As Date, s1 As Integer, e1 As Integer, 학년 As Integer, 반 As Integer, 나자신키 As String) As List(Of 걸림)
            ' Any exception ends the search and returns the hits gathered so far, so a failing
            ' source reads as having no clashes.
            Dim out As New List(Of 걸림)
            Try
                Select Case 상대
                    Case 종류.학년행사
                        Dim ct = EasyEduDb.Get학년행사(학년)
                        If ct Is Nothing Then Return out
                        For Each r As DataRow In ct.Rows
                            Dim rd As Date
                            ' Rows with an unreadable date or another date are skipped.
                            If Not 날짜읽기(칸(r, "날짜"), rd) OrElse rd <> d Then Continue For
                            Dim 시작 = 교시읽기(칸(r, "시작시간")), 끝 = 교시읽기(칸(r, "종료시간"))
                            If Not 교시겹침(s1, e1, 시작, 끝) Then Continue For
                            ' Grade events are read only for the given grade and always block the
                            ' whole grade; the reported period is the requested start, or the
                            ' row's start when the request has none.
                            out.Add(New 걸림 With {.갈래 = "겹침", .사유 = "학년행사", .상대 = 칸(r, "행사명"), .주제 = 칸(r, "학습주제"), .날짜 = d, .교시 = If(s1 > 0, s1, 시작), .대상 = 대상표기(학년, 0)})
                        Next
                    Case 종류.학교행사
                        Dim ct = EasyEduDb.Get학교행사()
                        If ct Is Nothing Then Return out
                        For Each r As DataRow In ct.Rows
                            Dim rd As Date
                            If Not 날짜읽기(칸(r, "날짜"), rd) OrElse rd <> d Then Continue For
                            If Not 학교행사적용(r, 학년) Then Continue For
                            Dim 시작 = 교시읽기(칸(r, "시작시간")), 끝 = 교시읽기(칸(r, "종료시간"))
                            ' Unlike the other kinds, a school event is skipped when either start
                            ' is unknown, so unknown periods never clash between school events.
                            If s1 <= 0 OrElse 시작 <= 0 Then Continue For
                            If Not 교시겹침(s1, e1, 시작, 끝) Then Continue For
                            ' The key has the form yyyy-MM-dd|start|end|trimmed name, matching the
                            ' key 전수점검_학교행사 builds; both must keep the same shape or a row will
                            ' match itself.
                            Dim 줄정체 = rd.ToString("yyyy-MM-dd") & "|" & 시작 & "|" & 끝 & "|" & 칸(r, "행사명").Trim
                            If 나자신키 <> "" AndAlso 나자신키 = 줄정체 Then Continue For
                            out.Add(New 걸림 With {.갈래 = "겹침", .사유 = "학교행사", .상대 = 칸(r, "행사명"), .주제 = 칸(r, "학습주제"), .날짜 = d, .교시 = If(s1 > 0, s1, 시작), .대상 = 대상표기(학년, 0)})
                        Next
                    Case 종류.비교과
                        Dim ct = EasyEduDb.Get비교과행사()
                        If ct Is Nothing Then Return out
                        For Each r As DataRow In ct.Rows
                            Dim rd As Date
                            If Not 날짜읽기(칸(r, "날짜"), rd) OrElse rd <> d Then Continue For
                            ' 숫자 keeps only digits, so "1학년" gives 1 and an empty cell gives 0;
                            ' 대상겹침 needs equal grades, so a target grade of 0 matches only a
                            ' request for grade 0.
                            Dim 그학년 = 숫자(칸(r, "대상학년")), 그반 = 숫자(칸(r, "대상반"))
                            If Not 대상겹침(학년, 반, 그학년, 그반) Then Continue For
                            Dim 시작 = 교시읽기(칸(r, "시작시간")), 끝 = 교시읽기(칸(r, "종료시간"))
                            If Not 교시겹침(s1, e1, 시작, 끝) Then Continue For
                            out.Add(New 걸림 With {.갈래 = "겹침", .사유 = "비교과행사", .상대 = 칸(r, "행사명"), .담당 = 칸(r, "담당"), .주제 = 칸(r, "학습주제"), .날짜 = d, .교시 = If(s1 > 0, s1, 시작), .대상 = 대상표기(그학년, 그반)})
                        Next
                    Case 종류.고정시간
                        ' 고정시간은 1·2학기 자료를 모두 본다.
                        For Each 학기 In New String() {"1학기", "2학기"}
                            ' Both terms are read with the same year setting; a term whose table
                            ' is missing is skipped.
                            Dim ct = EasyEduDb.Get교과고정시간(학년, 학기, AppSettings.gYear, -1)
                            If ct Is Nothing Then Continue For
                            For Each r As DataRow In ct.Rows
                                Dim rd As Date
                                If Not 날짜읽기(칸(r, "날짜"), rd) OrElse rd <> d Then Continue For
                                Dim 교시 = 교시읽기(칸(r, "교시"))
                                If Not 교시겹침(s1, e1, 교시, 교시) Then Continue For
                                ' This key is the date plus the period, matching the key 전수점검
                                ' builds for its 고정시간 rows.
                                Dim 줄정체 = rd.ToString("yyyy-MM-dd") & "|" & 교시
                                If 나자신키 <> "" AndAlso 나자신키 = 줄정체 Then Continue For
                                Dim 주제표기 = 칸(r, "단원명")
                                Dim 세주제 = 칸(r, "학습내용")
                                ' 단원명 "A" with 학습내용 "B" gives "A · B"; with only 학습내용 the topic is
                                ' "B".
                                If 세주제 <> "" Then 주제표기 = If(주제표기 = "", 세주제, 주제표기 & " · " & 세주제)
                                ' For a fixed period, 상대 holds the subject name and 교시 is the
                                ' row's own period.
                                out.Add(New 걸림 With {.갈래 = "겹침", .사유 = "고정시간", .상대 = 칸(r, "과목"), .주제 = 주제표기, .날짜 = d, .교시 = 교시, .대상 = 대상표기(학년, 0)})
                            Next
                        Next
                End Select
            Catch
            End Try
            Return out
        End Function

        ' ----- 순번·갈래 이름 -----

        ''' <summary>갈래(사유나 겹침 갈래 글) → 순번. 높을수록 앞선다.</summary>
        Public Function 우선순위(갈래 As String) As Integer
            ' The first matching test wins, so "행사일 · 이름" scores 90 before the 학교행사 test is
            ' reached, and "비교과행사" scores 60. Unknown text scores 40 and empty text 0. A holiday
            ' reason taken from _휴일 whose name holds none of the listed words also scores 40.
            Dim t = If(갈래, "").Trim()
            If t = "" Then Return 0
            ' 수업이 없는 날이면 맨 앞.
            If t.Contains("공휴") OrElse t.Contains("휴일") OrElse t.Contains("휴업") OrElse
               t.Contains("방학") OrElse t.Contains("주말") OrElse t = "일요일" OrElse t = "토요일" OrElse
               t.Contains("학기 시작 전") OrElse t.Contains("종업식 이후") OrElse t.Contains("학기 밖") Then Return 100
            If t.Contains("행사일") Then Return 90
            If t.Contains("학교행사") Then Return 80
            If t.Contains("학년행사") Then Return 70
            If t.Contains("비교과") Then Return 60
            If t.Contains("전담") Then Return 50
            If t.Contains("고정") Then Return 20
            Return 40
        End Function

        ''' <summary>사유 낱말을 화면의 갈래 이름(주말·방학·학기 밖·재량휴업·행사일·공휴일)으로.</summary>
        Public Function 갈래이름(사유 As String) As String
            ' Tests run in order: empty text gives "겹침", and any text that matches no test, such
            ' as a holiday name from _휴일, gives "공휴일".
            Dim t = If(사유, "").Trim()
            If t = "" Then Return "겹침"
            If t = "일요일" OrElse t = "토요일" Then Return "주말"
            If t.Contains("방학") Then Return "방학"
            If t.Contains("학기 시작 전") OrElse t.Contains("종업식 이후") Then Return "학기 밖"
            If t.Contains("재량") OrElse t.Contains("휴업") Then Return "재량휴업"
            If t.Contains("행사일") Then Return "행사일"
            Return "공휴일"
        End Function

        ''' <summary>자료가 바뀌었을 때 그 학년의 모든 일을 한 번 훑어 겹친 것을 찾는다.</summary>
        Public Function 전수점검(학년 As Integer) As List(Of 점검행)
            ' Each source runs in its own Try, so a failure in one still lets the others report.
            Dim out As New List(Of 점검행)
            달력읽기(학년, True)  ' 자료가 바뀌었음 — 달력도 새로 읽는다.
            ' 1) 고정시간 — 1·2학기.
            Try
                For Each hak In New String() {"1학기", "2학기"}
                    Dim tabf = EasyEduDb.Get교과고정시간(학년, hak, AppSettings.gYear, -1)
                    If tabf Is Nothing Then Continue For
                    For Each r As DataRow In tabf.Rows
                        Dim rd As Date
                        If Not 날짜읽기(칸(r, "날짜"), rd) Then Continue For
                        Dim 교시 = 교시읽기(칸(r, "교시"))
                        ' Passing this key stops the row from matching itself in the 고정시간 search;
                        ' it must match the key built in 상대찾기.
                        Dim 줄정체 = rd.ToString("yyyy-MM-dd") & "|" & 교시
                        Dim 붙임 = 칸(r, "과목")
                        Dim 단원 = 칸(r, "단원명")
                        Dim 주제 = 칸(r, "학습내용")
                        If 단원 <> "" Then 붙임 = 붙임 & " " & 단원
                        If 주제 <> "" Then 붙임 = 붙임 & " · " & 주제
                        ' Fixed periods are checked for the whole grade (반 0) at their single
                        ' period.
                        For Each 때 In 검사(종류.고정시간, rd, 교시, 교시, 학년, 0, 줄정체)
                            out.Add(New 점검행 With {.학년 = 학년, .내자료 = "고정시간", .내이름 = 붙임, .내과목 = 칸(r, "과목"), .내단원 = 단원, .내주제 = 주제, .걸림 = 때})
                        Next
                    Next
                Next
            Catch
            End Try
            ' 2) 학년행사 — 행사일 표식은 건너뛴다.
            Try
                Dim 학년행사T = EasyEduDb.Get학년행사(학년)
                If 학년행사T IsNot Nothing Then
                    For Each r As DataRow In 학년행사T.Rows
                        Dim rd As Date
                        If Not 날짜읽기(칸(r, "날짜"), rd) Then Continue For
                        ' Rows marked "행사일" only mark the day, so they are not checked as items.
                        If 칸(r, "적용과목").Trim = "행사일" Then Continue For
                        Dim 시작 As Integer = 교시읽기(칸(r, "시작시간")), 끝 As Integer = 교시읽기(칸(r, "종료시간"))
                        Dim 붙임 = 칸(r, "행사명")
                        Dim 주제 = 칸(r, "학습주제")
                        If 주제 <> "" Then 붙임 = 붙임 & " · " & 주제
                        ' No self key is needed here: 학년행사 is checked only against 비교과 and 고정시간,
                        ' so its own table is never searched.
                        For Each 때 In 검사(종류.학년행사, rd, 시작, 끝, 학년, 0)
                            out.Add(New 점검행 With {.학년 = 학년, .내자료 = "학년행사", .내이름 = 붙임, .내과목 = 칸(r, "적용과목"), .내주제 = 주제, .걸림 = 때})
                        Next
                    Next
                End If
            Catch
            End Try
            ' 3) 비교과 — 이 학년 대상인 것만.
            Try
                Dim 비교T = EasyEduDb.Get비교과행사()
                If 비교T IsNot Nothing Then
                    For Each r As DataRow In 비교T.Rows
                        Dim 그학년 = 숫자(칸(r, "대상학년"))
                        ' Only rows whose target grade equals 학년 exactly are checked.
                        If 그학년 <> 학년 Then Continue For
                        Dim rd As Date
                        If Not 날짜읽기(칸(r, "날짜"), rd) Then Continue For
                        Dim 그반 = 숫자(칸(r, "대상반")), 시작 As Integer = 교시읽기(칸(r, "시작시간")), 끝 As Integer = 교시읽기(칸(r, "종료시간"))
                        ' The row is checked with its own grade and class, so a class-level 비교과
                        ' meets grade events through 대상겹침's whole-grade rule.
                        For Each 때 In 검사(종류.비교과, rd, 시작, 끝, 그학년, 그반)
                            out.Add(New 점검행 With {.학년 = 학년, .내자료 = "비교과행사", .내이름 = 칸(r, "행사명"), .내과목 = 칸(r, "적용과목"), .내주제 = 칸(r, "학습주제"), .걸림 = 때})
                        Next
                    Next
                End If
            Catch
            End Try
            Return out
        End Function

        ''' <summary>학교행사 전수점검 — 행사가 적용되는 첫 학년을 기준으로 학교행사끼리 겹친 것을 찾는다.</summary>
        Public Function 전수점검_학교행사() As List(Of 점검행)
            ' Unlike 전수점검, this does not force a calendar reload; 검사 loads each 주는학년's calendar as
            ' needed.
            Dim out As New List(Of 점검행)
            Try
                Dim 싣자료 = EasyEduDb.Get학교행사()
                If 싣자료 Is Nothing Then Return out
                For Each r As DataRow In 싣자료.Rows
                    Dim rd As Date
                    If Not 날짜읽기(칸(r, "날짜"), rd) Then Continue For
                    If 칸(r, "적용과목").Trim = "행사일" Then Continue For   ' 행사일은 표식 — 겹침 대상이 아니다.
                    Dim 시작 = 교시읽기(칸(r, "시작시간")), 끝 = 교시읽기(칸(r, "종료시간"))
                    ' This self key must keep the same shape as the key built in the 학교행사 branch
                    ' of 상대찾기.
                    Dim 정체 = rd.ToString("yyyy-MM-dd") & "|" & 시작 & "|" & 끝 & "|" & 칸(r, "행사명").Trim
                    ' 이 행사가 적용되는 첫 학년(1~6)을 찾는다.
                    Dim 주는학년 As Integer = 0
                    Dim 학 = 1
                    ' The first applicable grade, from 1 to 6, stands in for the whole event when
                    ' the no-class check runs.
                    Do While 학 <= 6
                        If 학교행사적용(r, 학) Then
                            주는학년 = 학
                            Exit Do
                        End If
                        학 += 1
                    Loop
                    If 주는학년 = 0 Then Continue For   ' 어느 학년에도 적용되지 않는다
                    For Each 때 In 검사(종류.학교행사, rd, 시작, 끝, 주는학년, 0, 정체)
                        ' 행사일 때문에 수업이 없는 날로 걸린 것은 뺀다.
                        If 때.갈래 = "수업없는날" AndAlso 때.사유.StartsWith("행사일") Then Continue For
                        out.Add(New 점검행 With {.학년 = 주는학년, .내자료 = "학교행사", .내이름 = 칸(r, "행사명"), .내과목 = 칸(r, "적용과목"), .내주제 = 칸(r, "학습주제"), .걸림 = 때})
                    Next
                Next
            Catch
            End Try
            Return out
        End Function

        ''' <summary>학교행사가 이 학년에 적용되는가 — '학년N' 칸이 차 있으면 그 값으로, 아니면 적용란(빈 칸·'전'이면 모든 학년)으로 본다.</summary>
        Private Function 학교행사적용(r As DataRow, 학년 As Integer) As Boolean
            Try
                ' When a filled 학년N cell exists, it alone decides: 1, O, √, Y or True means
                ' applied, and any other value, such as 0 or X, means not applied.
                Dim s = 칸(r, "학년" & 학년)
                If s <> "" Then Return (s = "1" OrElse s.ToUpper() = "O" OrElse s = "√" OrElse s = "Y" OrElse s.ToUpper() = "TRUE")  ' 1 · O · √ · Y · True(학교행사 화면의 체크) = 포함
            Catch
            End Try
            ' With no filled 학년N cell, the 적용학년 text decides.
            Dim 적용 = 칸(r, "적용학년")
            If 적용 = "" Then Return True   ' 빈 칸 = 전체 학년
            If 적용.Contains("전") Then Return True
            ' This is a substring test, so "1,3" applies to grades 1 and 3, and "12" would also
            ' match grades 1 and 2.
            Return 적용.Contains(학년.ToString)
        End Function

        ''' <summary>행의 칸 글.</summary>
        Private Function 칸(r As DataRow, name As String) As String
            Try
                ' A null row, a missing column, DBNull and any read error all give "", so callers
                ' cannot tell a missing column from an empty cell; values are trimmed.
                If r Is Nothing OrElse Not r.Table.Columns.Contains(name) Then Return ""
                If IsDBNull(r(name)) Then Return ""
                Return r(name).ToString().Trim()
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>글에서 숫자만 뽑아 읽는다 — 대상 칸('2'·'1학년').</summary>
        Private Function 숫자(s As String) As Integer
            Dim n As Integer = 0
            ' All digits are joined, so "1학년 2반" gives 12; no digits, or a number too large for
            ' Integer, gives 0.
            Integer.TryParse(New String(If(s, "").Where(AddressOf Char.IsDigit).ToArray()), n)
            Return n
        End Function

        ''' <summary>전수점검에서 찾은 한 줄 — 어느 일(내자료·내이름·내과목·내단원·내주제)에 무엇이 걸렸나.</summary>
        Public Class 점검행
            ''' <summary>
            ''' The grade that was checked; for school events, the first grade the event applies to.
            ''' </summary>
            Public Property 학년 As Integer
            Public Property 내자료 As String = ""   ' "고정시간" / "학년행사" / "비교과행사" / "학교행사"
            Public Property 내이름 As String = ""
            Public Property 내과목 As String = ""
            Public Property 내단원 As String = ""
            Public Property 내주제 As String = ""
            ''' <summary>
            ''' The hit 검사 returned for this row, either a no-class day or one clashing item.
            ''' </summary>
            Public Property 걸림 As OverlapGuard.걸림
        End Class

    End Module
End Namespace
