Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Haksa

Namespace Services
' ============================================================================
' EssentialSeedService — 처음 쓰는 학교를 위한 필수 자료 자동 심기
'
' ── 왜 필요한가? ─────────────────────────────────────────────────────────────
' 계속 쓰는 학교는 db에 학사일정·공휴일·교육과정·시수배당이 다 있습니다.
' 그런데 "처음 설치"해서 아무것도 안 심어진 빈 db는 화면을 열어도 빈 칸뿐입니다.
'
' 이미 있는 HaksaAutoDraft(초안 계산기)가 전국 표준 초안을 만들어 줍니다.
' 이 서비스는 그 결과를 "화면에 나오는 것과 같은 형식으로" db에 심을 뿐입니다
' — 계산을 다시 만들지 않습니다.
'
' ── 안전망 ──────────────────────────────────────────────────────────────────
' • 한 번만: 플래그(필수자료심기_년도)가 있으면 즉시 나감.
' • 항목 단위: 심을 곳에 이미 자료가 있으면 그 항목은 손대지 않음.
' • 행사는 여기서 심지 않음 — 학사일정 확정 후 HaksaEventSync로만.
' ============================================================================
    Public Module EssentialSeedService

        ' 초안 계산기는 부르기 조금 무거우니 한 번만 시키고 같이 씁니다.
        Private _draft As HaksaAutoDraft.DraftResult = Nothing
        ''' <summary>
        ''' Set before the draft is built, so a failed build is not retried. The cached draft lasts
        ''' for the life of the process and is not keyed by year.
        ''' </summary>
        Private _draftTried As Boolean = False

        ''' <summary>
        ''' 아직 안 했으면 비어 있는 자료를 채우고, 뭘 채웠는지 리턴합니다.
        ''' 이미 했거나 심을 만한 게 없으면 빈 리스트를 돌려줍니다.
        ''' 어떤 경우에도 예외가 밖으로 나오지 않습니다.
        ''' </summary>
        Public Function SeedIfEmpty() As List(Of String)
            Dim added As New List(Of String)
            Try
                Dim flag = "필수자료심기_" & AppSettings.gYear
                ' The flag key includes the year, so each school year is seeded at most once.
                If DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetSetting(flag, "") = "1" Then Return added

                ' 각 계열은 서로 독립 — 하나가 실패해도 나머지는 계속 채웁니다.
                Dim 실패 As Boolean = False
                Try
                    If Seed학사일정() Then added.Add("학사일정")
                Catch
                    실패 = True
                End Try
                Try
                    If Seed공휴일() Then added.Add("공휴일")
                Catch
                    실패 = True
                End Try
                ' The curriculum is seeded only for the current default grade. Hour allotments
                ' below cover grades 1 to 6.
                Dim 기본학년 As Integer = AppSettings.gHaknyun
                Try
                    Dim 교육과정심음 = Seed교육과정IfEmpty(기본학년)
                    If 교육과정심음 > 0 Then added.Add("교육과정 " & 교육과정심음 & "과목")
                Catch : 실패 = True : End Try
                Try
                    ' 시수배당은 1~6학년 전부
                    Dim 시수심음 = Seed시수배당()
                    If 시수심음 > 0 Then added.Add("시수배당 " & 시수심음 & "학년분")
                Catch : 실패 = True : End Try

                ' 플래그: 모든 계열이 예외 없이 끝났을 때만 남기고, 이후로는 다시 검사하지 않습니다
                If Not 실패 Then EasyEduDb.SetSetting(flag, "1")

                ' 무엇이 언제 채워졌는지 seed.log에 남깁니다
                If added.Count > 0 Then
                    Try
                        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "seed.log"),
                            DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  심음: " & String.Join(" · ", added) & vbCrLf,
                            System.Text.Encoding.UTF8)
                    Catch : End Try
                End If
            Catch
            End Try
            ' An empty list can mean already done, nothing to seed, or a swallowed failure.
            Return added
        End Function

        Private Function 전국표준초안() As HaksaAutoDraft.DraftResult
            If Not _draftTried Then
                _draftTried = True
                Dim o As New HaksaAutoDraft.DraftOptions()
                o.재량일수 = 0   ' 표준 기본값
                Try : _draft = HaksaAutoDraft.Build(AppSettings.gYear, o, Nothing) : Catch : End Try
            End If
            Return _draft
        End Function

        ' ── 학사일정 심기 — 초안이 8줄 미만이면 스킵(엉성한 채움 방지) ──
        Friend Function Seed학사일정() As Boolean
            If EasyEduDb.Get학사일정(0).Rows.Count > 0 Then Return False
            Dim dr = 전국표준초안()
            ' A draft of fewer than 8 items is not written, and the calendar stays empty.
            If dr Is Nothing OrElse dr.Haksa Is Nothing OrElse dr.Haksa.Count < 8 Then Return False
            Dim dt As New DataTable()
            Dim cols() = {"연도", "학기", "항목명", "날짜", "요일", "비고"}
            For Each c In cols : dt.Columns.Add(c, GetType(String)) : Next
            dt.Columns.Add("학년", GetType(Integer))
            For Each it As Tuple(Of String, DateTime) In dr.Haksa
                Dim r = dt.NewRow()
                ' Grade 0 marks school-wide rows, and the same 0 is passed to Save학사일정. The
                ' semester is left blank.
                r("학년") = 0 : r("연도") = AppSettings.gYear : r("학기") = ""
                r("항목명") = it.Item1
                ' A draft item with no date (the default DateTime) is kept with a blank date and
                ' weekday.
                If it.Item2 = Nothing Then
                    r("날짜") = "" : r("요일") = ""
                Else
                    r("날짜") = it.Item2.ToString("yyyy.MM.dd") : r("요일") = 한글요일(it.Item2)
                End If
                r("비고") = ""
                dt.Rows.Add(r)
            Next
            EasyEduDb.Save학사일정(0, dt)
            Return True
        End Function

        ' ── 공휴일 심기 — 초안의 공휴일(재량 제외), 초안이 없으면 HolidayCalc 계산으로 ──
        Friend Function Seed공휴일() As Boolean
            If EasyEduDb.Get공휴일(0).Rows.Count > 0 Then Return False
            Dim 연도 As Integer = 0
            ' The year must parse and be 2000 or later, even when the draft supplies the holidays.
            If Not Integer.TryParse(AppSettings.gYear, 연도) OrElse 연도 < 2000 Then Return False
            Dim dt As New DataTable()
            dt.Columns.Add("학년", GetType(Integer))
            For Each c In {"날짜", "요일", "휴일명", "비고"} : dt.Columns.Add(c, GetType(String)) : Next
            Dim dr = 전국표준초안()
            If dr IsNot Nothing AndAlso dr.Gong IsNot Nothing AndAlso dr.Gong.Count > 0 Then
                For Each it As Tuple(Of Date, String, String) In dr.Gong
                    ' Discretionary days are dropped by name. Entries with a null name are kept.
                    If it.Item2 IsNot Nothing AndAlso it.Item2.Contains("재량") Then Continue For
                    Dim r = dt.NewRow()
                    r("학년") = 0 : r("날짜") = it.Item1.ToString("yyyy.MM.dd")
                    r("요일") = 한글요일(it.Item1) : r("휴일명") = it.Item2 : r("비고") = If(it.Item3, "")
                    dt.Rows.Add(r)
                Next
            Else
                ' The computed holidays are used only when the draft is missing or has no
                ' holidays.
                For Each it As Tuple(Of Date, String) In HolidayCalc.학년도공휴일(연도)
                    Dim r = dt.NewRow()
                    r("학년") = 0 : r("날짜") = it.Item1.ToString("yyyy.MM.dd")
                    r("요일") = 한글요일(it.Item1) : r("휴일명") = it.Item2 : r("비고") = ""
                    dt.Rows.Add(r)
                Next
            End If
            ' Nothing is saved when no rows are left, for example when every draft entry was
            ' discretionary.
            If dt.Rows.Count = 0 Then Return False
            EasyEduDb.Save공휴일(0, dt)
            Return True
        End Function

        ' ── 교육과정 심기 — 이미 있는 과목은 절대 손대지 않음 ──
        ' hak=1..6. 학기(1학기/2학기) 안에서 교과코드마다 원본을 하나 골라 심음.
        ' 같은 코드에 출판사별로 여러 줄이 있으면 저장된 "검인정_" 설정을 따르고,
        ' 설정이 없으면 스킵.
        Public Function Seed교육과정IfEmpty(hak As Integer) As Integer
            If hak < 1 OrElse hak > 6 Then Return 0
            Dim 심음 As Integer = 0
            For Each 학기 In {"1학기", "2학기"}
                Dim src As DataTable = Nothing
                Try : src = EasyEduDb.Get교육과정원본전체(hak, 학기, AppSettings.gYear) : Catch : End Try
                If src Is Nothing OrElse src.Rows.Count = 0 Then Continue For
                ' 코드 → (교과명, 출판사 목록(등장 순))
                Dim 밴드 As New Dictionary(Of String, Tuple(Of String, List(Of String)))()
                For Each rr As DataRow In src.Rows
                    Dim code = Convert.ToString(rr("교과코드")).Trim()
                    Dim nm = Convert.ToString(rr("교과명")).Trim()
                    Dim co = Convert.ToString(rr("출판사")).Trim()
                    If code = "" Then Continue For
                    If Not 밴드.ContainsKey(code) Then 밴드(code) = Tuple.Create(nm, New List(Of String)())
                    If Not 밴드(code).Item2.Contains(co) Then 밴드(code).Item2.Add(co)
                Next
                For Each kv As KeyValuePair(Of String, Tuple(Of String, List(Of String))) In 밴드
                    Dim code As String = kv.Key
                    Dim nm As String = kv.Value.Item1
                    Dim cos As List(Of String) = kv.Value.Item2
                    ' 이미 저장본이 있으면 그 과목은 안 건드림
                    Dim 기존 As String = ""
                    Try : 기존 = EasyEduDb.Get교육과정2(hak, 학기, code, AppSettings.gYear) : Catch : End Try
                    ' Only saved content longer than 100 characters counts as existing. Shorter
                    ' content is overwritten by the save below.
                    If 기존.Length > 100 Then Continue For
                    ' 심을 출판사 고르기
                    Dim 심을출판사 As String = Nothing
                    If cos.Count = 1 Then
                        심을출판사 = cos(0)
                    Else
                        Dim 선택 As String = ""
                        ' The key uses the subject name, not the code; for example, grade 3 and
                        ' "과학" give "검인정_3_과학". The stored choice must be one of the listed
                        ' publishers.
                        Try : 선택 = EasyEduDb.GetSetting("검인정_" & hak & "_" & nm, "").Trim() : Catch : End Try
                        If 선택 <> "" AndAlso cos.Contains(선택) Then
                            심을출판사 = 선택
                        Else
                            Continue For
                        End If
                    End If
                    Dim 원본 As String = ""
                    Try : 원본 = EasyEduDb.Get교육과정원본(hak, 학기, code, 심을출판사, AppSettings.gYear) : Catch : End Try
                    ' A source of 100 characters or fewer is treated as absent.
                    If 원본.Length <= 100 Then Continue For
                    Try
                        ' The count goes up only after the save succeeds. The same code saved in
                        ' both semesters counts twice.
                        EasyEduDb.Save교육과정2(hak, 학기, code, nm, AppSettings.gYear, 원본)
                        심음 += 1
                    Catch : End Try
                Next
            Next
            Return 심음
        End Function

        ' ── 시수배당 심기 — 국가 기준 시수를 기본값으로.
        ' 자료가 이미 하나라도 있으면 그 학년은 건드리지 않음. ──
        Friend Function Seed시수배당() As Integer
            Dim 심음 As Integer = 0
            For 학년 As Integer = 1 To 6
                ' 이미 있으면 손대지 않음
                Dim 있음 As DataTable = Nothing
                Try : 있음 = EasyEduDb.Get시수조정(학년, AppSettings.gYear) : Catch : End Try
                ' Any existing row for the grade leaves that whole grade untouched.
                If 있음 IsNot Nothing AndAlso 있음.Rows.Count > 0 Then Continue For

                Dim 기준 As Dictionary(Of String, Integer) =
                    DevExpress.WindowsMailClient.Win.Modules.Sisubaedang.SisuRules.국가기준(학년)
                If 기준 Is Nothing OrElse 기준.Count = 0 Then Continue For

                Dim dt As New DataTable()
                dt.Columns.Add("학기구분", GetType(String)) : dt.Columns.Add("교과명", GetType(String))
                dt.Columns.Add("기준시수", GetType(Integer)) : dt.Columns.Add("증감시수", GetType(Integer))
                dt.Columns.Add("편성시수", GetType(Integer)) : dt.Columns.Add("일학기시수", GetType(Integer))
                dt.Columns.Add("이학기시수", GetType(Integer)) : dt.Columns.Add("비례모드", GetType(String))
                ' Odd grades get "홀수학년" and even grades get "짝수학년"; for example, grade 3 gives
                ' "홀수학년".
                Dim 학기구분 As String = If(학년 Mod 2 = 1, "홀수학년", "짝수학년")
                For Each fe As KeyValuePair(Of String, Integer) In 기준
                    Dim 교과명 As String = fe.Key
                    ' Grades 1 and 2 store the full name in place of the short "창체".
                    If 학년 <= 2 AndAlso 교과명 = "창체" Then 교과명 = "창의적체험활동"
                    Dim r = dt.NewRow()
                    r("학기구분") = 학기구분 : r("교과명") = 교과명 : r("기준시수") = fe.Value
                    ' The organised hours start equal to the standard, with zero adjustment. Both
                    ' semester splits start at 0.
                    r("증감시수") = 0 : r("편성시수") = fe.Value : r("일학기시수") = 0 : r("이학기시수") = 0
                    r("비례모드") = ""
                    dt.Rows.Add(r)
                Next

                ' The count goes up only when the save does not throw.
                Try : EasyEduDb.Save시수조정(학년, AppSettings.gYear, dt) : 심음 += 1 : Catch : End Try
            Next
            Return 심음
        End Function

        ' ── 작은 도우미 ──
        Private Function 평일로(d As Date) As Date
            Do While d.DayOfWeek = DayOfWeek.Saturday OrElse d.DayOfWeek = DayOfWeek.Sunday
                d = d.AddDays(1)
            Loop
            Return d
        End Function

        Private Function 한글요일(d As Date) As String
            ' DayOfWeek runs from Sunday = 0 to Saturday = 6, so it indexes the string directly;
            ' for example, Wednesday (3) gives "수".
            Return "일월화수목금토".Substring(d.DayOfWeek, 1)
        End Function

    End Module
End Namespace
