' Finds where a grade event and an extracurricular item for the same grade, and either that class
' or the whole grade, fall on the same day and overlapping periods. 검사 is the entry point: it
' serves one cached result per grade-class key, or else calls 계산. 계산 loads both sides through
' Load행사 and Load비교과, which turn rows into 시간칸 values with normalised date keys and period
' numbers, then pairs them by date through 겹치나. The resulting 겹침 list feeds the text builders 짧은글
' and 안내문, and the file logs 로그 and 재료로그. Those logs write only when EASYEDU_OVERLAP is exactly
' "1".
Imports System.Data
Imports System.Text
Imports System.IO
Imports System.Windows.Forms
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Bigyo

Namespace Modules.Hangsa
    ''' <summary>학년행사 DB의 행사가 같은 학년·반의 비교과(그 반 또는 전반)와 같은 날·같은 시간에 놓이는지 찾아 알려주는 도우미.
    ''' 어디에서 부르든 겹치는 목록 하나를 돌려받아 "어디에 두 가지가 있다"고 알려 줄 때 쓴다.
    ''' 캐시: 같은 학년·반을 20초 안에 다시 부르면 읽은 값을 바로 돌려준다.
    ''' 읽기 일은 한곳에서만 한다: BigyoSource(비교과 원자료), EasyEduDb.Get학년행사(학년행사 DB).</summary>
    Public Module HangsaBigyoConflict

        '───────────────────────────────────────────────────────────────
        '  캐시 — "학년-반" 기준. 캐시초가 지나거나 대상이 바뀌면 다시 읽는다.
        '───────────────────────────────────────────────────────────────
        Private Const 캐시초 As Integer = 20            ' 이 초 안의 같은 대상은 기억값을 돌려준다
        ''' <summary>
        ''' All cache reads and writes go through this lock, but 계산 runs outside it, so two callers
        ''' that miss at once can both compute, and the last to finish sets the cache.
        ''' </summary>
        Private ReadOnly _잠금 As New Object()          ' 여러 화면이 동시에 부르는 길 — 줄을 세운다
        ''' <summary>
        ''' Holds a single key, so asking for another grade-class replaces the cached result rather
        ''' than adding to it.
        ''' </summary>
        Private _캐시키 As String = ""
        Private _캐시값 As List(Of 겹침) = Nothing
        Private _캐시시각 As Date = Date.MinValue

        ''' <summary>캐시를 비운다. (다음 검사 때 비교과·학년행사를 다시 읽는다)</summary>
        Public Sub 강제갱신()
            SyncLock _잠금
                _캐시키 = "" : _캐시값 = Nothing : _캐시시각 = Date.MinValue
            End SyncLock
        End Sub

        ''' <summary>학년·반의 행사/비교과 겹침 목록을 돌려준다. 같은 학년·반으로 캐시초 안에 또 부르면
        ''' 다시 읽지 않고 기억값을 돌려준다.</summary>
        Public Function 검사(학년 As Integer, 반 As Integer) As List(Of 겹침)
            ' Key example: grade 2, class 3 gives "2-3".
            Dim k As String = 학년 & "-" & 반
            SyncLock _잠금
                If _캐시키 = k AndAlso _캐시값 IsNot Nothing AndAlso (Date.Now - _캐시시각).TotalSeconds < 캐시초 Then
                    ' Returns a copy so a caller that edits its list cannot change the cached
                    ' list.
                    Return New List(Of 겹침)(_캐시값)
                End If
            End SyncLock
            Dim 결과 = 계산(학년, 반)
            SyncLock _잠금
                _캐시키 = k : _캐시값 = 결과 : _캐시시각 = Date.Now
            End SyncLock
            ' The cache keeps 결과 itself, so the caller gets a copy here too.
            Return New List(Of 겹침)(결과)
        End Function

        ''' <summary>학년·반의 행사/비교과 겹침 목록 — 검사와 같다(캐시를 함께 쓴다).</summary>
        Public Function 겹침목록By학년반(학년 As Integer, 반 As Integer) As List(Of 겹침)
            Return 검사(학년, 반)
        End Function

        ''' <summary>실제 겹침 계산. 검사가 부른다.</summary>
        Private Function 계산(학년 As Integer, 반 As Integer) As List(Of 겹침)
            Dim 결과 As New List(Of 겹침)()
            Try
                Dim 행사들 = Load행사(학년)
                Dim 비교들 = Load비교과(학년, 반)    ' 그 반과 전반의 비교과

                '[재료 로그] — 불 때마다, 사이의 힘(BigyoSource)이 알려 준 값.
                '"비교과에서 문제의 날 값이 오는가" 한눈에 본다. 꺼 두려면 EASYEDU_OVERLAP 환경변수를 비운다.
                재료로그(학년, 반, 행사들, 비교들)

                ' With nothing on either side there is nothing to pair, so the empty list returns
                ' at once.
                If 행사들.Count = 0 OrElse 비교들.Count = 0 Then Return 결과

                '날짜별 짧은 목록
                Dim 날짜별 As New Dictionary(Of String, List(Of 시간칸))
                ' Groups extracurricular items by the normalised date string, so each event is
                ' compared only with items on its own day.
                For Each b In 비교들
                    If Not 날짜별.ContainsKey(b.날짜) Then 날짜별(b.날짜) = New List(Of 시간칸)()
                    날짜별(b.날짜).Add(b)
                Next

                For Each e In 행사들
                    If Not 날짜별.ContainsKey(e.날짜) Then Continue For
                    For Each b In 날짜별(e.날짜)
                        Dim 시작 As Integer, 끝 As Integer
                        ' 시작 and 끝 come back from 겹치나 as the reported period range of this pair.
                        If Not 겹치나(e, b, 시작, 끝) Then Continue For
                        결과.Add(New 겹침() With {
                            .날짜 = e.날짜, .학년 = 학년, .반 = b.반,
                            .시작교시 = 시작, .끝교시 = 끝,
                            .행사명 = e.이름, .행사과목 = e.과목,
                            .비교과명 = b.이름, .비교과과목 = b.과목, .담당 = b.담당,
                            .행사일인가 = e.종일})
                    Next
                Next
            Catch
            End Try

            '날짜·시간순 정리.
            Try
                결과 = 결과.OrderBy(Function(x) x.날짜).ThenBy(Function(x) x.시작교시).ToList()
            Catch
            End Try
            ' Exceptions in loading, pairing or sorting are swallowed, so a failure yields
            ' whatever was collected so far, possibly empty, never an exception.
            Return 결과
        End Function

        ''' <summary>
        ''' Both sides are already known to share a date. An all-day event always matches and
        ''' reports the item's own periods, with 0 where it has none.
        ''' </summary>
        Private Function 겹치나(e As 시간칸, b As 시간칸, ByRef 시작 As Integer, ByRef 끝 As Integer) As Boolean
            If e.종일 Then
                시작 = If(b.시작 > 0, b.시작, 0) : 끝 = If(b.끝 > 0, b.끝, 0)
                Return True
            End If
            ' An event without a start period, or an item without a start period, still counts as
            ' a clash for the whole day, reported as periods 0~0.
            If e.시작 <= 0 OrElse Not (b.시작 > 0) Then
                시작 = 0 : 끝 = 0 : Return True          ' 교시 없음 = 같은 날
            End If
            ' Inclusive range test. Event 2~4 and item 4~6 overlap at 4~4. Event 1~2 and item 3~5
            ' do not, because 3 > 2.
            If e.시작 > b.끝 OrElse b.시작 > e.끝 Then Return False
            시작 = System.Math.Max(e.시작, b.시작) : 끝 = System.Math.Min(e.끝, b.끝)
            Return True
        End Function

        '───────────────────────────────────────────────────────────────
        '  재료: 학년행사 — 학년행사 DB에서 (Get학년행사)
        '───────────────────────────────────────────────────────────────
        Private Function Load행사(학년 As Integer) As List(Of 시간칸)
            Dim 목록 As New List(Of 시간칸)()
            Try
                ' Opens the database lazily when no path has been set yet.
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
                Dim dt As DataTable = EasyEduDb.Get학년행사(학년)
                If dt Is Nothing Then Return 목록
                For Each r As DataRow In dt.Rows
                    ' Dates from both sources go through 날짜정규화, so they meet as the same
                    ' "yyyy-MM-dd" key in 계산.
                    Dim d = 날짜정규화(글(r, "날짜"))      ' DB "2026-06-01"→ 키로
                    Dim 이름 = 글(r, "행사명")
                    ' Rows with no usable date or no name are dropped.
                    If d = "" OrElse 이름 = "" Then Continue For
                    Dim 과목 = 글(r, "적용과목")
                    Dim ev As New 시간칸() With {
                        .날짜 = d, .이름 = 이름, .과목 = 과목, .담당 = 글(r, "담당"),
                        .시작 = 교시(글(r, "시작시간")), .끝 = 교시(글(r, "종료시간")), .종일 = (과목 = "행사일")}
                    ' A missing or smaller end period is raised to the start. Start 3 with end 0
                    ' becomes 3~3.
                    If ev.끝 < ev.시작 Then ev.끝 = ev.시작
                    목록.Add(ev)
                Next
            Catch
            End Try
            Return 목록
        End Function

        Private Function Load비교과(학년 As Integer, 반 As Integer) As List(Of 시간칸)
            Dim 목록 As New List(Of 시간칸)()
            Try
                Dim src As DataTable = BigyoSource.Load()
                If src Is Nothing Then Return 목록
                For Each r As DataRow In src.Rows
                    ' Takes the first run of digits, so "2학년" gives 2. A value with no digits
                    ' gives 0 and never equals a real grade.
                    Dim rgrd = 숫자(글(r, "대상학년"))
                    If rgrd <> 학년 Then Continue For
                    ' An empty value, a value containing "전", or one with no digits gives 0, the
                    ' whole-grade marker.
                    Dim 자리반 = 반번호(글(r, "대상반"))         '자리에 적힌 반. 0=전반
                    ' Whole-grade items are kept for every class. Items for another class are
                    ' skipped.
                    If 자리반 <> 0 AndAlso 자리반 <> 반 Then Continue For ' 다른 반 것
                    Dim d = 날짜정규화(글(r, "날짜"))
                    Dim 이름 = 글(r, "행사명")
                    If d = "" OrElse 이름 = "" Then Continue For
                    Dim bg As New 시간칸() With {
                        .날짜 = d, .이름 = 이름, .과목 = 글(r, "적용과목"), .담당 = 글(r, "담당"),
                        .반 = 자리반,
                        .시작 = 교시(글(r, "시작시간")), .끝 = 교시(글(r, "종료시간"))}
                    ' Same end-period clamp as for events.
                    If bg.끝 < bg.시작 Then bg.끝 = bg.시작
                    목록.Add(bg)
                Next
            Catch
            End Try
            Return 목록
        End Function

        '───────────────────────────────────────────────────────────────
        '  화면 말 — 겹침 목록을 받아, 보여 줄 글을 돌려준다.
        '───────────────────────────────────────────────────────────────
        ''' <summary>한 줄 짧은 말. 칸 안이 좁으면 이걸 둔다.</summary>
        Public Function 짧은글(list As List(Of 겹침)) As String
            ' Null or empty input gives an empty string, so a caller can test the result for "" to
            ' decide whether to show anything.
            If list Is Nothing OrElse list.Count = 0 Then Return ""
            Return "행사와 비교과가 겹칩니다 — " & list.Count & "건"
        End Function

        ''' <summary>본격적인 안내문. 경고인 줄에 띄우거나 확인할 자리에 둔다.</summary>
        Public Function 안내문(list As List(Of 겹침), Optional 최대 As Integer = 15) As String
            If list Is Nothing OrElse list.Count = 0 Then Return ""
            Dim sb As New StringBuilder()
            sb.AppendLine("행사와 비교과가 같은 시간입니다 — " & list.Count & "건. 한쪽의 날짜나 교시를 고쳐 주세요.")
            sb.AppendLine()
            Dim 세 = 0
            For Each x As 겹침 In list
                세 += 1
                ' With the default 최대 of 15 and 20 entries, 15 lines are written and then one line
                ' for the remaining 5.
                If 세 > 최대 Then sb.AppendLine("  … 외 " & (list.Count - 최대) & "건") : Exit For
                sb.AppendLine("  · " & x.한줄)
            Next
            Return sb.ToString()
        End Function

        '───────────────────────────────────────────────────────────────
        '  검산 로그 — "어떤 재료로 이 판단을 냈나"를 본다.
        '───────────────────────────────────────────────────────────────
        Private Sub 재료로그(학년 As Integer, 반 As Integer, ev As List(Of 시간칸), bg As List(Of 시간칸))
            ' Any value other than exactly "1", including an unset variable, turns this log off.
            If Environment.GetEnvironmentVariable("EASYEDU_OVERLAP") <> "1" Then Return
            Try
                Dim 경로 = Path.Combine(Application.StartupPath, "overlap.log")
                Dim sb As New StringBuilder()
                ' Records which source BigyoSource reported for the item data, server or local.
                sb.AppendLine("--- 재료 " & Date.Now.ToString("HH:mm:ss") & "  " & 학년 & "학년 " & 반 & "반 : 학년행사 " & ev.Count & "건 / 비교과 " & bg.Count & "건  (비교과 출처=" & If(BigyoSource.LastFromServer, "서버", "로컬비상") & ")")
                For Each b As 시간칸 In bg
                    sb.AppendLine("    비교과 " & b.날짜 & " " & b.시작 & "~" & b.끝 & "교시 " & b.이름 & " [" & b.과목 & "] " & If(b.반 <= 0, "전반", b.반 & "반"))
                Next
                ' Appends in UTF-8 to overlap.log in the startup folder. Write failures are
                ' swallowed so logging never breaks the check.
                File.AppendAllText(경로, sb.ToString(), Encoding.UTF8)
            Catch
            End Try
        End Sub

        '───────────────────────────────────────────────────────────────
        '  검산 로그 (어떤 화면에서 불렸나 + 그때 어떤 겹침이 있었나). 실행 폴더의 overlap.log
        '───────────────────────────────────────────────────────────────
        Public Sub 로그(어디 As String, 학년 As Integer, 반 As Integer, list As List(Of 겹침), Optional 경고띄움 As String = "")
            If Environment.GetEnvironmentVariable("EASYEDU_OVERLAP") <> "1" Then Return
            '꺼 두려면: EASYEDU_OVERLAP 환경변수를 비운다(또는 "1"이 아니게 한다).
            Try
                Dim 경로 = Path.Combine(Application.StartupPath, "overlap.log")
                Dim sb As New StringBuilder()
                ' The warning text is added to the header only when 경고띄움 is not empty.
                sb.AppendLine("=== [" & 어디 & "] " & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  " & 학년 & "학년 " & 반 & "반  겹침 " & If(list Is Nothing, 0, list.Count) & "건" & If(경고띄움 <> "", "  경고=" & 경고띄움, "") & " ===")
                If list IsNot Nothing Then
                    For Each x As 겹침 In list
                        sb.AppendLine("  " & x.한줄)
                    Next
                End If
                File.AppendAllText(경로, sb.ToString(), Encoding.UTF8)
            Catch
            End Try
        End Sub

        '───────────────────────────────────────────────────────────────
        '  겹침 한 건
        '───────────────────────────────────────────────────────────────
        Public Class 겹침
            Public Property 날짜 As String = ""
            ''' <summary>
            ''' 검사 fills this with the grade it was asked for, not a value read from the row.
            ''' </summary>
            Public Property 학년 As Integer
            Public Property 반 As Integer                ' 반 번호. 전반이면 0
            Public Property 시작교시 As Integer
            Public Property 끝교시 As Integer
            Public Property 행사명 As String = ""
            Public Property 행사과목 As String = ""
            Public Property 비교과명 As String = ""
            Public Property 비교과과목 As String = ""
            Public Property 담당 As String = ""
            Public Property 행사일인가 As Boolean

            ''' <summary>한 줄 설명. 로그와 화면 안내문에 동시에 쓴다.</summary>
            Public ReadOnly Property 한줄 As String
                Get
                    Dim s As New StringBuilder()
                    ' Starts with the short date form from 날짜표시.
                    s.Append(날짜표시(날짜))
                    If 행사일인가 Then
                        s.Append(" 종일")
                    ElseIf 시작교시 > 0 Then
                        s.Append(" ").Append(시작교시)
                        ' The range is shown only when it spans more than one period: 3~5 gives "
                        ' 3~5교시", and 3~3 gives " 3교시".
                        If 끝교시 > 시작교시 Then s.Append("~").Append(끝교시)
                        s.Append("교시")
                    Else
                        ' Period 0 means the pair was matched only by sharing a day.
                        s.Append(" (교시 없음·같은 날)")
                    End If
                    s.Append(" : 행사[").Append(행사명).Append("]")
                    If 행사과목 <> "" Then s.Append("(").Append(행사과목).Append(")")
                    s.Append(" ↔ ").Append(반표시()).Append(" 비교과[").Append(비교과명).Append("]")
                    If 담당 <> "" Then s.Append("(").Append(담당).Append(")")
                    Return s.ToString()
                End Get
            End Property

            Private Function 반표시() As String
                ' Zero or below is shown as the whole grade.
                If 반 <= 0 Then Return "전반"
                Return 반 & "반"
            End Function
        End Class

        '───────────────────────────────────────────────────────────────
        '   버킷
        '───────────────────────────────────────────────────────────────
        Private Class 시간칸
            Public 날짜 As String = ""
            Public 이름 As String = ""
            Public 과목 As String = ""
            Public 담당 As String = ""
            ''' <summary>
            ''' Events never set this field, so it stays 0 for them.
            ''' </summary>
            Public 반 As Integer               ' 비교과 행 버킷에 자리 반 (행사는 0)
            Public 시작 As Integer
            ''' <summary>
            ''' Period numbers come from 교시, so they are never negative, and the loaders keep 끝 at
            ''' or above 시작.
            ''' </summary>
            Public 끝 As Integer
            Public 종일 As Boolean
        End Class

        '───────────────────────────────────────────────────────────────
        '  값 읽기와 날짜·교시 거르기
        '───────────────────────────────────────────────────────────────
        Private Function 글(row As DataRow, col As String) As String
            Try
                If Not row.Table.Columns.Contains(col) Then Return ""
                ' A missing column or a null value gives "". Any other value is converted to text
                ' and trimmed.
                Return If(row(col), "").ToString().Trim()
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Produces the "yyyy-MM-dd" key that both loaders and 계산 share, or "" when no date can be
        ''' read.
        ''' </summary>
        Public Function 날짜정규화(txt As String) As String
            If String.IsNullOrEmpty(txt) Then Return ""
            Dim dt As Date
            ' First tries ordinary parsing in the current culture.
            If Date.TryParse(txt, dt) Then Return dt.ToString("yyyy-MM-dd")   ' 2026-06-01
            Dim sb As New StringBuilder()                                    ' 20260601 따위
            For Each ch In txt : If Char.IsDigit(ch) Then sb.Append(ch)
            Next
            ' The fallback keeps only the digits and reads the first eight as yyyyMMdd in the
            ' invariant culture. Fewer than eight digits, or an invalid date, gives "".
            Dim ds = sb.ToString()
            If ds.Length >= 8 AndAlso Date.TryParseExact(ds.Substring(0, 8), "yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, dt) Then
                Return dt.ToString("yyyy-MM-dd")
            End If
            Return ""
        End Function

        ''' <summary>날짜 보이기: "6.1(월)".</summary>
        Public Function 날짜표시(ymd As String) As String
            Dim dt As Date
            If Date.TryParse(ymd, dt) Then
                Dim 요일() = {"일", "월", "화", "수", "목", "금", "토"}
                ' DayOfWeek counts from Sunday as 0, which matches the order of 요일. Text that
                ' cannot be parsed is returned unchanged.
                Return dt.Month & "." & dt.Day & "(" & 요일(CInt(dt.DayOfWeek)) & ")"
            End If
            Return If(ymd, "")
        End Function

        Private Function 교시(t As String) As Integer
            Dim n As Integer = 0
            ' Strips the "교시" suffix, so "3교시" gives 3. Text that is not a number gives 0.
            Integer.TryParse(If(t, "").Replace("교시", "").Trim(), n)
            ' Negative periods become 0, which 겹치나 treats as having no period.
            If n < 0 Then n = 0
            Return n
        End Function

        Private Function 숫자(t As String) As Integer
            Dim n As Integer = 0, sb As New StringBuilder()
            ' Stops at the first non-digit after digits have started, so "3-1" gives 3, "12반"
            ' gives 12, and text with no digits gives 0.
            For Each ch In If(t, "") : If Char.IsDigit(ch) Then sb.Append(ch) Else If sb.Length > 0 Then Exit For
            Next
            Integer.TryParse(sb.ToString(), n)
            Return n
        End Function

        Private Function 반번호(t As String) As Integer
            If String.IsNullOrEmpty(t) Then Return 0
            ' Any text containing "전" means the whole grade, even if it also contains digits.
            If t.Contains("전") Then Return 0
            Return 숫자(t)
        End Function
    End Module
End Namespace
