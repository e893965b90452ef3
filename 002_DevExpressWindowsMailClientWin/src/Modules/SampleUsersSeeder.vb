Imports DevExpress.WindowsMailClient.Win.Data
Imports System.Text

Namespace Modules

    ''' <summary>
    ''' 개발·시연용 샘플 사용자(담임 6 + 전담 3 + 비교과 3 = 12명) 등록/초기화 로직.
    '''
    ''' 설계 원칙 — "등록한 사용자마다 자신의 기본시간표를 가진다".
    '''  - 담임은 [20 담임선생님기본시간표]로, 과목 추가해 채우는 폼이다.
    '''  - 그러나 샘플 시딩은 폼 UI를 거치면 잘못된 셀이 섞이므로 불가하다.
    '''  - 따라서 데이터 레이어 Save기본시간표를 직접 불러 25칸(월~금 × 1~5교시)을 채운다.
    '''  - 전담은 [085] Save전담교사기본시간표로 채운다. 비교과는 서버가 정본이라
    '''    로컬에 시딩하지 않는다.
    '''  - 연간시간표(기본→연간 펼치기)는 각 폼을 열어 저장하면 생성된다.
    ''' </summary>
    Public Module SampleUsersSeeder

        ''' <summary>
        ''' 학년행사만 다시 시드 — 1~6학년을 같은 방식(각 30건)으로. 나머지 데이터는 그대로.
        ''' </summary>
        Public Function SeedHangsaOnly(yr As String) As String
            Dim sb As New StringBuilder()
            sb.AppendLine("[학년행사 재시드] 1~6학년 각 30건")
            ' There is no existence check here. Every grade is always overwritten, and each grade
            ' has its own Try so one failure does not stop the others.
            For g = 1 To 6
                Try
                    Dim dt = BuildHangsa(g, yr)
                    EasyEduDb.Save학년행사(g, dt)
                    sb.AppendLine($"  ✔ {g}학년 {dt.Rows.Count}건")
                Catch ex As Exception
                    sb.AppendLine($"  ✘ {g}학년: {ex.Message}")
                End Try
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Grade and Ban stay 0 for 전담 and 비교과 users. Subject stays empty for 담임 users.
        ''' </summary>
        Public Class SampleUser
            Public Id As String = ""      ' 아이디(담임=학년-반, 전담·비교과는 접두-이름)
            Public Name As String = ""    ' 교사명
            Public Kind As String = ""    ' 담임 / 전담 / 비교과
            Public Grade As Integer = 0
            Public Ban As Integer = 0
            Public Subject As String = "" ' 전담 과목 / 비교과명
        End Class

        ''' <summary>
        ''' 샘플 전체 명단(고정 12명). 담임 6명은 학년별 ID N-1로 고정해 담임 조회와 맞춘다.
        ''' </summary>
        Public Function Roster() As List(Of SampleUser)
            Dim list As New List(Of SampleUser)
            Dim 담명 = {"김일담", "이이담", "박삼담", "최사담", "정오담", "강육담"}
            For g = 1 To 6
                ' The 담임 id is grade, a hyphen, then 1, for example "3-1". CleanupOthers also
                ' rebuilds this form from 학년 and 반.
                list.Add(New SampleUser With {
                    .Id = g & "-1", .Name = 담명(g - 1), .Kind = "담임", .Grade = g, .Ban = 1})
            Next
            list.Add(New SampleUser With {.Id = "전-김철수", .Name = "김철수", .Kind = "전담", .Subject = "과학"})
            list.Add(New SampleUser With {.Id = "전-이영희", .Name = "이영희", .Kind = "전담", .Subject = "음악"})
            list.Add(New SampleUser With {.Id = "전-박민수", .Name = "박민수", .Kind = "전담", .Subject = "영어"})
            list.Add(New SampleUser With {.Id = "비-보건", .Name = "보건", .Kind = "비교과", .Subject = "보건"})
            list.Add(New SampleUser With {.Id = "비-급식", .Name = "급식", .Kind = "비교과", .Subject = "급식"})
            list.Add(New SampleUser With {.Id = "비-상담", .Name = "상담", .Kind = "비교과", .Subject = "상담"})
            Return list
        End Function

        ''' <summary> 전담 과목 → (학년들, 주당 시간수). 과목마다 다르게 해서 여러 학년의
        ''' 전담시간표를 볼 게 생기게 한다. 같은 학기 같은 선생 시간 겹치지 않게 수기 배정. </summary>
        Private Function JeondamPlan(u As SampleUser) As List(Of Integer())
            ' (학년, 반, 요일번호(0=월), 교시) — 선생마다 다른 칸을 써서 겹치지 않게.
            Dim p As New List(Of Integer())
            ' A subject not listed here returns an empty plan, and the teacher is saved with no
            ' cells.
            Select Case u.Subject
                Case "과학"   ' 5·6학년, 주 2
                    p.Add({5, 1, 0, 3}) : p.Add({5, 1, 2, 3})
                    p.Add({6, 1, 1, 3}) : p.Add({6, 1, 3, 3})
                Case "음악"   ' 3·4학년, 주 2
                    p.Add({3, 1, 0, 4}) : p.Add({3, 1, 2, 4})
                    p.Add({4, 1, 1, 4}) : p.Add({4, 1, 3, 4})
                Case "영어"   ' 5·6학년, 주 2
                    p.Add({5, 1, 1, 5}) : p.Add({5, 1, 4, 5})
                    p.Add({6, 1, 0, 5}) : p.Add({6, 1, 2, 5})
            End Select
            Return p
        End Function

        ''' <summary>
        ''' 샘플 사용자 일괄 등록. force=False면 기존 데이터가 있는 단계는 건너뛰어
        ''' 이미 채워진 것을 보존한다. 덮어쓰기가 켜지면 전부 다시 쓴다.
        ''' </summary>
        Public Function Run(Optional force As Boolean = False) As String
            Dim sb As New StringBuilder()
            Dim yr = AppSettings.gYear
            sb.AppendLine("=== 샘플 사용자 12명 등록 ===")
            sb.AppendLine($"연도={yr} 학교={AppSettings.gSchool} (덮어쓰기={force})")
            sb.AppendLine()

            Dim users = Roster()

            '─────────────────────────────────────────────────────────
            ' [1] 학반등록 (232) — 담임은 학년-반, 전담·비교과는 과목을 구분(전담 +).
            '─────────────────────────────────────────────────────────
            sb.AppendLine("[1] 학반등록")
            For Each u In users
                Try
                    ' 담임 rows pass Nothing for 구분. 전담 rows get "<subject> 전담", for example "과학
                    ' 전담". 비교과 rows get the subject alone.
                    Dim gubun As String = Nothing
                    If u.Kind = "전담" Then gubun = u.Subject & " 전담"
                    If u.Kind = "비교과" Then gubun = u.Subject
                    ' 아이디를 명시 지정 — 저장 뒤 담당으로 기본시간표/행사를 찾으니 필수.
                    EasyEduDb.Save학반ById(u.Id, u.Grade, u.Ban, u.Name, u.Kind, False, "", gubun, Nothing)
                    sb.AppendLine($"  ✔ {u.Kind} {u.Name} (아이디={u.Id}" &
                                  If(u.Kind = "담임", $", {u.Grade}학년 {u.Ban}반", $", {u.Subject}") & ")")
                Catch ex As Exception
                    sb.AppendLine($"  ✘ {u.Name}: {ex.Message}")
                End Try
            Next

            '─────────────────────────────────────────────────────────
            ' [2] 담임 기본시간표 — 학기별 25칸(월~금 × 1~5교시)을
            '     Save기본시간표로 직접 기록한다. 이게 "담임이 자신의 기본시간표를 가진다"
            '     실체다. 연간표 펼치기는 연간시간표 폼(#120)을 열어 저장하면 생성된다.
            '─────────────────────────────────────────────────────────
            sb.AppendLine()
            sb.AppendLine("[2] 담임 기본시간표")
            For Each u In users.Where(Function(x) x.Kind = "담임")
                Try
                    Dim filled As Integer = 0
                    Dim noted As Integer = 0
                    For Each 학기 In {"1학기", "2학기"}
                        ' 이미 데이터가 있으면 force가 아닌 한 보존.
                        Dim exist = EasyEduDb.Get기본시간표(u.Grade, u.Ban, 학기, yr)
                        ' Existence is checked per semester, so a teacher can end up with one
                        ' semester kept and the other newly filled. When both are written, filled
                        ' reaches 50 cells.
                        If Not force AndAlso exist IsNot Nothing AndAlso exist.Rows.Count > 0 Then
                            noted += 1
                            Continue For
                        End If
                        Dim dt = BuildDamimBasic(u.Grade)
                        EasyEduDb.Save기본시간표(u.Grade, u.Ban, 학기, yr, dt)
                        filled += dt.Rows.Count
                    Next
                    sb.AppendLine($"  ✔ {u.Grade}-{u.Ban} {filled}칸 저장" &
                                  If(noted > 0, $" (이미 있어 건너뛴 학기 {noted})", ""))
                Catch ex As Exception
                    sb.AppendLine($"  ✘ {u.Grade}-{u.Ban}: {ex.Message}")
                End Try
            Next

            '─────────────────────────────────────────────────────────
            ' [3] 전담 기본시간표 — 과목마다 학년이 달라(과학5·6 2시간,
            '     음악3·4 2시간, 영어5·6 2시간) 여러 학년의 전담시간표를 볼 수 있다.
            '     같은 학기 같은 선생 시간 겹치지 않게 정해진 칸을 쓴다.
            '─────────────────────────────────────────────────────────
            sb.AppendLine()
            sb.AppendLine("[3] 전담 기본시간표(로컬)")
            For Each u In users.Where(Function(x) x.Kind = "전담")
                Try
                    ' 요일·교시를 직접 둬서 주 2시간(같은 학년 두 요일)이 한 칸에
                    ' 덮이지 않게 한다 — 겹치면 화면에 1시간만 보인다.
                    Dim noted As Integer = 0
                    For Each 학기 In {"1학기", "2학기"}
                        ' 이미 데이터가 있으면 force가 아닌 한 보존.
                        Dim exist = EasyEduDb.Get전담교사기본시간표(u.Name, 학기, yr)
                        If Not force AndAlso exist IsNot Nothing AndAlso exist.Rows.Count > 0 Then noted += 1 : Continue For
                        ' Each semester gets a fresh table built from the same plan, so 1학기 and
                        ' 2학기 hold identical slots.
                        Dim dt As New DataTable()
                        dt.Columns.Add("요일") : dt.Columns.Add("교시", GetType(Integer))
                        dt.Columns.Add("과목") : dt.Columns.Add("대상학년", GetType(Integer))
                        dt.Columns.Add("대상반", GetType(Integer)) : dt.Columns.Add("특별실")
                        Dim 요일s = {"월", "화", "수", "목", "금"}
                        For Each slot In JeondamPlan(u)
                            ' slot = {학년, 반, 요일번호, 교시}
                            dt.Rows.Add(요일s(slot(2)), slot(3), u.Subject, slot(0), slot(1), u.Subject & "실")
                        Next
                        EasyEduDb.Save전담교사기본시간표(u.Name, 학기, yr, dt)
                    Next
                    ' Count is every slot across both grades, which is 4 for each sample subject.
                    sb.AppendLine($"  ✔ {u.Name}({u.Subject}) 주 {JeondamPlan(u).Count}시간 × 1·2학기" &
                                  If(noted > 0, $" (이미 있어 건너뛴 학기 {noted})", ""))
                Catch ex As Exception
                    sb.AppendLine($"  ✘ {u.Name}: {ex.Message}")
                End Try
            Next

            '─────────────────────────────────────────────────────────
            ' [4] 비교과 행사
            '─────────────────────────────────────────────────────────
            sb.AppendLine()
            sb.AppendLine("[4] 비교과 행사")
            ' 비교과의 정본은 서버다. 샘플에서 로컬에 시딩하지 않고 현황만 알린다.
            For Each u In users.Where(Function(x) x.Kind = "비교과")
                Try
                    Dim exist = EasyEduDb.Get비교과행사ByOwner(u.Id)
                    ' Nothing is written locally in either branch. force only decides which status
                    ' line is printed.
                    If Not force AndAlso exist IsNot Nothing AndAlso exist.Rows.Count > 0 Then
                        sb.AppendLine($"  · {u.Name} 이미 있음({exist.Rows.Count}건) — 건너뜀") : Continue For
                    End If
                    sb.AppendLine($"  · {u.Name}({u.Subject}) 로컬 시딩 안 함 — 비교과 정본=서버")
                Catch ex As Exception
                    sb.AppendLine($"  ✘ {u.Name}: {ex.Message}")
                End Try
            Next

            '─────────────────────────────────────────────────────────
            ' [5] 학년행사 — 각 학년 30건, 날짜를 달력 전체에 흩뿌려
            '     사전기간 화면에 여러 달의 행사가 보이게 한다.
            '─────────────────────────────────────────────────────────
            sb.AppendLine()
            sb.AppendLine("[5] 학년행사")
            For g = 1 To 6
                Try
                    Dim exist = EasyEduDb.Get학년행사(g)
                    If Not force AndAlso exist IsNot Nothing AndAlso exist.Rows.Count > 0 Then
                        sb.AppendLine($"  · {g}학년 이미 있음({exist.Rows.Count}건) — 건너뜀") : Continue For
                    End If
                    Dim dt = BuildHangsa(g, yr)
                    EasyEduDb.Save학년행사(g, dt)
                    ' The report lists all 30 event names for each grade that was written.
                    sb.AppendLine($"  ✔ {g}학년 {dt.Rows.Count}건 — {String.Join(", ", dt.Rows.Cast(Of DataRow)().Select(Function(x) x("행사명").ToString()))}")
                Catch ex As Exception
                    sb.AppendLine($"  ✘ {g}학년: {ex.Message}")
                End Try
            Next

            '─────────────────────────────────────────────────────────
            ' [6] 학교행사 — 전학년 대상 5건
            '─────────────────────────────────────────────────────────
            sb.AppendLine()
            sb.AppendLine("[6] 학교행사")
            Try
                Dim exist = EasyEduDb.Get학교행사()
                If Not force AndAlso exist IsNot Nothing AndAlso exist.Rows.Count > 0 Then
                    sb.AppendLine($"  · 이미 있음({exist.Rows.Count}건) — 건너뜀")
                Else
                    Dim dt = BuildSchoolHangsa(yr)
                    EasyEduDb.Save학교행사(dt)
                    sb.AppendLine($"  ✔ {dt.Rows.Count}건 — {String.Join(", ", dt.Rows.Cast(Of DataRow)().Select(Function(x) x("행사명").ToString()))}")
                End If
            Catch ex As Exception
                sb.AppendLine($"  ✘ {ex.Message}")
            End Try

            '─────────────────────────────────────────────────────────
            ' [7] 전담 과목 교육과정 — 과목별로 대상학년(학기당 40차시) 채움.
            '     화면(#080)은 과목에서 학년을 잡으므로 과목에 학년 자료가 있어야 표에 보인다.
            '─────────────────────────────────────────────────────────
            sb.AppendLine()
            sb.AppendLine("[7] 전담 과목 교육과정")
            Dim 과목s As Object()() = {
                New Object() {"과", "과학", New Integer() {5, 6}},
                New Object() {"음", "음악", New Integer() {3, 4}},
                New Object() {"영", "영어", New Integer() {5, 6}}}
            For Each 과 In 과목s
                Dim 과명 As String = CStr(과(0)), 바른이름 As String = CStr(과(1))
                ' Element 2 of each entry must be an Integer array for this cast. The grade lists
                ' match the grades used in JeondamPlan.
                Dim 학년A() As Integer = CType(과(2), Integer())
                For Each 학년 As Integer In 학년A
                    For Each 학기 In {"1학기", "2학기"}
                        Try
                            ' 존재 확인과 저장은 약칭('과') 키로 한다.
                            Dim exist = EasyEduDb.Get교육과정2(학년, 학기, 과명, yr)
                            ' Stored JSON of 10 characters or fewer is treated as having no
                            ' curriculum, so it gets reseeded even without force.
                            If Not force AndAlso exist IsNot Nothing AndAlso exist.Length > 10 Then
                                sb.AppendLine($"  · {학년}학년 {학기} {바른이름} 이미 있음 — 건너뜀") : Continue For
                            End If
                            Dim json = BuildCurriJson(바른이름, 학년, 학기)
                            ' Storage is keyed by the short name ('과'). The full name ('과학') is
                            ' passed separately and is also used to build the content.
                            EasyEduDb.Save교육과정2(학년, 학기, 과명, 바른이름, yr, json)
                            sb.AppendLine($"  ✔ {학년}학년 {학기} {바른이름} 40차시")
                        Catch ex As Exception
                            sb.AppendLine($"  ✘ {학년}학년 {학기} {바른이름}: {ex.Message}")
                        End Try
                    Next
                Next
            Next

            '─────────────────────────────────────────────────────────
            ' 연간시간표(담임·전담)는 데이터 레이어 함수가 없다. 기본시간표를
            ' "펼치는" 동작은 각 폼(#120 연간시간표, #085 전담연간시간표)의 변환 로직
            ' 안에 있다. 기본시간표를 채워두었으므로 연간시간표 폼을 열어
            ' 저장 한 번이면 화면에 생성된다. 여기서는 선행조건 충족만 보장.
            '─────────────────────────────────────────────────────────
            sb.AppendLine()
            sb.AppendLine("※ 연간시간표(담임·전담)는 기본시간표를 펼쳐 만드는 것이라 각 폼에서 생성한다.")
            sb.AppendLine("   120 연간시간표 / 085 전담연간시간표를 열어 저장하면 이 샘플로 채워진다.")
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' 최고관리자 신분의 학교/지역을 맞추고, 그 외 사용자는 지운다. 샘플 12명(아이디 명단)은
        ''' 남기고 나머지 교사는 삭제한다 — 학반등록(232)뿐 아니라 전담 기본시간표(085),
        ''' 비교과 행사(093)도 함께 정리해 잔여물이 없게 한다.
        ''' </summary>
        Public Function CleanupOthers() As String
            Dim sb As New StringBuilder()
            Dim yr = AppSettings.gYear
            sb.AppendLine("=== 최고관리자(예시교사) 맞추기 + 기존 사용자 정리 ===")

            '─────────────────────────────────────────────────────────
            ' [1] 최고관리자 신분 — 교사이름은 그대로, 학교/지역만 바꾼다.
            '─────────────────────────────────────────────────────────
            ' 로그인은 서버(TB_TEACHER)를 경유해야 통과되니 최고관리자 행 자체는
            ' 지우지 않는다 — "건드리지 않기"가 핵심.
            sb.AppendLine("[1] 신분 설정")
            Try
                Dim prevSchool = EasyEduDb.GetSetting("학교명", "")
                Dim prevCity = EasyEduDb.GetSetting("시도", "")
                Dim prevTeacher = EasyEduDb.GetSetting("교사명", "")
                sb.AppendLine($"  전: 시도={prevCity} 학교={prevSchool} 교사={prevTeacher}")
                ' Only 시도 and 학교명 are written. 교사명 is read for the report but left unchanged.
                EasyEduDb.SetSetting("시도", "경기")
                EasyEduDb.SetSetting("학교명", "예시초등학교")
                sb.AppendLine($"  후: 시도=경기 학교=예시초등학교 교사={prevTeacher}(그대로)")
            Catch ex As Exception
                sb.AppendLine("  설정 오류: " & ex.Message)
            End Try

            sb.AppendLine()
            ' Ids are used to match 학반 rows and event owners. Names are used only for the 전담
            ' timetable list, which is keyed by teacher name.
            Dim keepIds As HashSet(Of String) = New HashSet(Of String)(Roster().Select(Function(u) u.Id))
            Dim keepNames As HashSet(Of String) = New HashSet(Of String)(Roster().Select(Function(u) u.Name))

            '─────────────────────────────────────────────────────────
            ' [2] 학반등록(232) — 샘플 아이디가 아닌 모든 사용자 삭제. 담임은 아이디=학년-반.
            '─────────────────────────────────────────────────────────
            sb.AppendLine($"[2] 학반등록 정리 (남길 12명: {String.Join(", ", Roster().Select(Function(u) u.Name))})")
            Try
                Dim dt = EasyEduDb.Get학반목록()
                Dim toDel As New List(Of String)
                If dt IsNot Nothing Then
                    For Each row As DataRow In dt.Rows
                        Dim id = If(dt.Columns.Contains("아이디"), If(row("아이디"), "").ToString().Trim(), "")
                        Dim nm = If(dt.Columns.Contains("교사명"), If(row("교사명"), "").ToString().Trim(), "")
                        ' Without a stored 아이디, the id is rebuilt as 학년-반 (for example "3-1").
                        ' This is the same form Roster gives the 담임 sample users, so they still
                        ' match keepIds.
                        If id = "" Then id = row("학년").ToString() & "-" & row("반").ToString()
                        If keepIds.Contains(id) Then Continue For   ' 샘플 12명은 그대로
                        toDel.Add($"{nm}({id})")
                    Next
                End If
                Dim deleted As New List(Of String)
                For Each item In toDel
                    ' This recovers the id from the "name(id)" report string by taking the text
                    ' after the "(" and stripping the trailing ")". For example, "김철수(전-김철수)"
                    ' gives "전-김철수".
                    Dim id = item.Substring(item.IndexOf("("c) + 1).TrimEnd(")"c)
                    ' An error on one delete is swallowed so the remaining deletions still run.
                    ' A failed item is reported separately and left out of the count below.
                    Try
                        EasyEduDb.Delete학반ById(id)
                        deleted.Add(item)
                    Catch delEx As Exception
                        sb.AppendLine($"  ✘ {item}: {delEx.Message}")
                    End Try
                Next
                sb.AppendLine($"  지움 {deleted.Count}명: " & String.Join(", ", deleted))
            Catch ex As Exception
                sb.AppendLine("  정리 오류: " & ex.Message)
            End Try

            '─────────────────────────────────────────────────────────
            ' [3] 전담선생님 기본시간표(085) — 샘플 전담 3명 외에, 로컬에 기본시간표가
            '     남은 전담선생이 있으면 빈 표로 덮어 정리한다.
            '─────────────────────────────────────────────────────────
            sb.AppendLine()
            sb.AppendLine("[3] 전담 기본시간표 정리")
            Try
                Dim jList = EasyEduDb.Get전담교사목록(yr)
                Dim cleared As New List(Of String)
                If jList IsNot Nothing Then
                    For Each t In jList
                        ' 전담 timetables are saved under the teacher's name (Save전담교사기본시간표 gets
                        ' u.Name), so this filter compares against names, not ids.
                        If keepNames.Contains(t) Then Continue For   ' 샘플 전담 3명은 그대로
                        For Each 학기 In {"1학기", "2학기"}
                            ' Other teachers' timetables are overwritten with an empty table that
                            ' has the same six columns the seeder writes, instead of being
                            ' deleted.
                            Dim empty As New DataTable()
                            empty.Columns.Add("요일") : empty.Columns.Add("교시", GetType(Integer))
                            empty.Columns.Add("과목") : empty.Columns.Add("대상학년", GetType(Integer))
                            empty.Columns.Add("대상반", GetType(Integer)) : empty.Columns.Add("특별실")
                            EasyEduDb.Save전담교사기본시간표(t, 학기, yr, empty)
                        Next
                        cleared.Add(t)
                    Next
                End If
                sb.AppendLine($"  비움 {cleared.Count}명: " & String.Join(", ", cleared))
            Catch ex As Exception
                sb.AppendLine("  정리 오류: " & ex.Message)
            End Try

            '─────────────────────────────────────────────────────────
            ' [4] 비교과 행사(093) — 샘플 비교과 아이디 외에 행사가 남은 사용자 정리.
            '     소유자별로 빈 표를 저장해 행사를 비운다.
            '─────────────────────────────────────────────────────────
            sb.AppendLine()
            sb.AppendLine("[4] 비교과 행사 정리")
            Try
                Dim ev = EasyEduDb.Get비교과행사()
                Dim leftOwners As New List(Of String)
                If ev IsNot Nothing AndAlso ev.Columns.Contains("학반아이디") Then
                    For Each row As DataRow In ev.Rows
                        Dim own = If(row("학반아이디"), "").ToString().Trim()
                        ' Rows with no owner are skipped, and each remaining owner is collected
                        ' once. Each owner then gets a single empty save.
                        If own = "" OrElse keepIds.Contains(own) Then Continue For
                        If Not leftOwners.Contains(own) Then leftOwners.Add(own)
                    Next
                End If
                For Each own In leftOwners
                    Dim dt As New DataTable()
                    ' These are the same 17 columns BuildBigyo produces, so the empty save matches
                    ' the 093 format.
                    For Each c In New String() {"학반아이디", "담당", "순번", "날짜", "요일", "대상학년", "대상반", "행사명",
                                                "적용과목", "시작시간", "종료시간", "학습주제", "관련영역1", "관련영역2",
                                                "관련영역3", "시수", "비고"}
                        dt.Columns.Add(c)
                    Next
                    Try : EasyEduDb.Save비교과행사(own, dt) : Catch : End Try
                Next
                sb.AppendLine($"  지움 {leftOwners.Count}명분: " & String.Join(", ", leftOwners))
            Catch ex As Exception
                sb.AppendLine("  정리 오류: " & ex.Message)
            End Try

            sb.AppendLine()
            sb.AppendLine("※ 서버(TB_TEACHER)의 다른 교사는 건드리지 않았다 — 서버 정리는 별도 지시 필요.")
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' 현재 학교의 교사 구성과 담당 현황을 덤프한다 — '빠진 선생' 사고를 막기 위한
        ''' 점검 도구. 학반등록(담임·전담·비교과)과 서버가 정본인 전담 명단, 로컬 기본시간표,
        ''' 행사와 시간표 현황을 함께 찍어, 어느 교사가 어디서 보이고 빠지는지 대조할 수 있게 한다.
        ''' </summary>
        Public Function DumpRoster() As String
            Dim sb As New StringBuilder()
            Dim yr = AppSettings.gYear

            sb.AppendLine("=== 학교 · 학반 · 전담 · 비교과 현황 ===")
            sb.AppendLine($"학교명   : {AppSettings.gSchool}")
            sb.AppendLine($"시도     : {AppSettings.gCity}")
            sb.AppendLine($"연도     : {yr}")
            sb.AppendLine($"로그인   : {AppSettings.gTeacher}  ({AppSettings.gHaknyun}학년 {AppSettings.gBan}반)")

            '─────────────────────────────────────────────────────────
            ' [1] 학반등록 전체 — 담임·전담·비교과 전원. 구분별로 묶어 찍는다.
            '─────────────────────────────────────────────────────────
            sb.AppendLine()
            sb.AppendLine("[학반등록 전체]")
            Try
                Dim dt = EasyEduDb.Get학반목록()
                If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                    sb.AppendLine("  (없음)")
                Else
                    sb.AppendLine($"  총 {dt.Rows.Count}명")
                    ' 구분별 그룹
                    Dim groups As New Dictionary(Of String, List(Of String))
                    For Each row As DataRow In dt.Rows
                        ' An empty 구분 is shown as 담임, which matches the Nothing that Run passes
                        ' for 담임 rows.
                        Dim gubun = If(dt.Columns.Contains("구분"), If(row("구분"), "").ToString().Trim(), "")
                        If gubun = "" Then gubun = "담임"
                        Dim nm = If(dt.Columns.Contains("교사명"), If(row("교사명"), "").ToString(), "")
                        Dim id = If(dt.Columns.Contains("아이디"), If(row("아이디"), "").ToString(), "")
                        Dim gk = If(dt.Columns.Contains("학년"), row("학년").ToString(), "")
                        Dim bk = If(dt.Columns.Contains("반"), row("반").ToString(), "")
                        Dim gu = If(dt.Columns.Contains("반이름"), If(row("반이름"), "").ToString(), "")
                        If Not groups.ContainsKey(gubun) Then groups(gubun) = New List(Of String)
                        groups(gubun).Add($"{nm}({id}" & If(gubun = "담임", $", {gk}-{bk}", If(gu <> "", ", " & gu, "")) & ")")
                    Next
                    For Each kv In groups
                        sb.AppendLine($"  {kv.Key} {kv.Value.Count}명: " & String.Join(", ", kv.Value))
                    Next
                End If
            Catch ex As Exception
                sb.AppendLine("  조회 오류: " & ex.Message)
            End Try

            '─────────────────────────────────────────────────────────
            ' [2] 전담 — 서버가 정본인 명단과, 로컬에 남은 기본시간표 보유 현황.
            '     서버에는 있는데 로컬에서 빠진 교사가 있는지 이 대조로 드러난다.
            '─────────────────────────────────────────────────────────
            sb.AppendLine()
            sb.AppendLine("[전담]")
            Try
                Dim jNames = EasyEduDb.Get전담교사목록(yr)
                sb.AppendLine("  로컬 기본시간표 보유: " & If(jNames Is Nothing OrElse jNames.Count = 0, "(없음)", String.Join(", ", jNames)))
                ' A Nothing list is replaced by an empty one so the loop simply does not run.
                For Each t In If(jNames, New List(Of String))
                    For Each 학기 In {"1학기", "2학기"}
                        Dim tt = EasyEduDb.Get전담교사기본시간표(t, 학기, yr)
                        Dim cnt = If(tt Is Nothing, 0, tt.Rows.Count)
                        Dim tasks As New List(Of String)
                        If tt IsNot Nothing Then
                            For Each r As DataRow In tt.Rows
                                ' Each task key looks like "과학5-1". Duplicates are dropped so each
                                ' class appears once per semester, however many cells it has.
                                Dim task = If(r("과목"), "").ToString() & If(tt.Columns.Contains("대상학년"), r("대상학년").ToString(), "") & "-" & If(tt.Columns.Contains("대상반"), r("대상반").ToString(), "")
                                If Not tasks.Contains(task) Then tasks.Add(task)
                            Next
                        End If
                        sb.AppendLine($"    {t} {학기}: {cnt}칸  담당={String.Join(", ", tasks)}")
                    Next
                Next
                sb.AppendLine("  서버 명단(정본): " & String.Join(", ", JeondamRosterNames(yr)))
            Catch ex As Exception
                sb.AppendLine("  조회 오류: " & ex.Message)
            End Try

            '─────────────────────────────────────────────────────────
            ' [3] 비교과 — 등록된 비교과와 행사 현황.
            '─────────────────────────────────────────────────────────
            sb.AppendLine()
            sb.AppendLine("[비교과]")
            Try
                Dim dt = EasyEduDb.Get비교과목록()
                sb.AppendLine($"  비교과 등록 {If(dt Is Nothing, 0, dt.Rows.Count)}명")
                If dt IsNot Nothing Then
                    For Each row As DataRow In dt.Rows
                        Dim nm = If(dt.Columns.Contains("교사명"), If(row("교사명"), "").ToString(), "")
                        Dim id = If(dt.Columns.Contains("아이디"), If(row("아이디"), "").ToString(), "")
                        Dim cnt = EasyEduDb.Get비교과행사ByOwner(id)
                        sb.AppendLine($"    {nm}({id}) 행사 {If(cnt Is Nothing, 0, cnt.Rows.Count)}건")
                    Next
                End If
                Dim ev = EasyEduDb.Get비교과행사()
                sb.AppendLine($"  비교과 행사 전체 {If(ev Is Nothing, 0, ev.Rows.Count)}건")
            Catch ex As Exception
                sb.AppendLine("  조회 오류: " & ex.Message)
            End Try

            sb.AppendLine()
            sb.AppendLine("[행사]")
            Try
                Dim sh = EasyEduDb.Get학교행사()
                sb.AppendLine($"  학교행사 {If(sh Is Nothing, 0, sh.Rows.Count)}건")
                For g = 1 To 6
                    Dim gh = EasyEduDb.Get학년행사(g)
                    sb.AppendLine($"  {g}학년 행사 {If(gh Is Nothing, 0, gh.Rows.Count)}건")
                Next
            Catch ex As Exception
                sb.AppendLine("  조회 오류: " & ex.Message)
            End Try

            sb.AppendLine()
            sb.AppendLine("[시간표]")
            Try
                For g = 1 To 6
                    ' Only class 1 of each grade in 1학기 is checked. The annual timetable is
                    ' reported as a character count of the stored string.
                    Dim bt = EasyEduDb.Get기본시간표(g, 1, "1학기", yr)
                    Dim yt = EasyEduDb.Get연간시간표2(g, 1, "1학기", yr)
                    sb.AppendLine($"  {g}-1 기본시간표 {If(bt Is Nothing, 0, bt.Rows.Count)}칸 / 연간시간표2 {If(yt Is Nothing, 0, yt.Length)}자")
                Next
            Catch ex As Exception
                sb.AppendLine("  조회 오류: " & ex.Message)
            End Try

            Return sb.ToString()
        End Function

        ''' <summary>
        ''' 서버(TB_TEACHER)가 정본인 전담 명단. 실패 시 빈 목록.
        ''' </summary>
        Private Function JeondamRosterNames(yr As String) As List(Of String)
            Try
                ' Any failure yields an empty list, so the dump still prints the server line.
                Return Jeondam.JeondamRoster.GetTeacherNames(yr)
            Catch ex As Exception
                Return New List(Of String)()
            End Try
        End Function

        ''' <summary>
        ''' 담임선생님 기본시간표를 만든다. [20] Save기본시간표에 넘기는 형식(요일·교시·과목명
        ''' 3열)과 동일하게 — "월~금 × 1~5교시" 25칸. 과목은 한글 1글자로,
        ''' 학년별 과목 목록을 차례로 돌려 채운다.
        ''' </summary>
        Private Function BuildDamimBasic(grade As Integer) As DataTable
            Dim dt As New DataTable()
            dt.Columns.Add("요일") : dt.Columns.Add("교시", GetType(Integer)) : dt.Columns.Add("과목명")
            Dim 요일s = {"월", "화", "수", "목", "금"}
            ' 1~2학년은 국수바슬즐(5), 3~6학년은 국수사과체음미영도실(10) — 한글 1글자.
            Dim 풀이s = If(grade <= 2,
                {"국", "수", "바", "슬", "즐"},
                {"국", "수", "사", "과", "체", "음", "미", "영", "도", "실"})
            Dim t = 0
            For day = 0 To 4
                For p = 1 To 5
                    ' Five periods a day means t Mod 5 always equals p - 1 for grades 1 and 2, so
                    ' every day repeats 국수바슬즐. With the 10-subject list, Monday gets 국수사과체,
                    ' Tuesday gets 음미영도실, and Wednesday starts the cycle again.
                    dt.Rows.Add(요일s(day), p, 풀이s(t Mod 풀이s.Length))
                    t += 1
                Next
            Next
            Return dt
        End Function

        ''' <summary>
        ''' 교육과정2 저장용 JSON. 첫 행(r0)은 빈 행이고, 이어서
        ''' 4개 단원 × 10차시 = 40행을 채운다. 47칸 중 열20(순번), 열22(대단원),
        ''' 열24(학교행사), 열27(차시), 열31(학습주제)만 채우고 나머지는 빈 칸.
        ''' </summary>
        Private Function BuildCurriJson(subjectName As String, grade As Integer, hakki As String) As String
            ' 대단원 4개
            Dim 단원s = {
                "1. " & subjectName & " 첫걸음", "2. 함께 배우는 " & subjectName, "3. 깊이 보는 " & subjectName,
                "4. " & subjectName & " 마무리"}
            Dim sb As New StringBuilder()
            sb.Append("{""rows"":[")
            ' Row r0 is written with an empty cells array, so the saved JSON holds 41 rows: r0
            ' plus 40 lesson rows.
            sb.Append("{""cells"":[]}")  ' r0 = 추가 학습활동
            Dim 순번 As Integer = 0
            For Each tan In 단원s
                For i As Integer = 1 To 10
                    순번 += 1
                    ' Substring(3) drops the "N. " prefix of a single-digit unit number. "1. 과학
                    ' 첫걸음" becomes "과학 첫걸음 - 3차시 학습" for the third lesson.
                    Dim 주제 As String = $"{tan.Substring(3)} - {i}차시 학습"
                    ' 47칸 중 채울 칸만: 순번 열20, 대단원 열22, 학교행사 열24, 차시 열27, 학습주제 열31
                    Dim c(46) As String
                    For k As Integer = 0 To 46 : c(k) = "" : Next
                    c(20) = 순번.ToString()           ' 순번
                    c(22) = tan                      ' 대단원
                    ' 순번 keeps counting from 1 to 40 across all four units, while the 차시 value i
                    ' restarts at 1 to 10 inside each unit.
                    c(24) = $"{grade}학년 {hakki} {subjectName} {순번}"        ' 학교행사
                    c(27) = i.ToString()             ' 차시
                    c(31) = 주제                      ' 학습주제
                    sb.Append(",{""cells"":[")
                    For j As Integer = 0 To 46
                        If j > 0 Then sb.Append(",")
                        sb.Append("""" & EscJson(c(j)) & """")
                    Next
                    sb.Append("]}")
                Next
            Next
            sb.Append("]}")
            Return sb.ToString()
        End Function

        Private Function EscJson(s As String) As String
            If s Is Nothing Then Return ""
            ' Backslashes are escaped first so the backslashes added by the later replacements are
            ' not doubled. CR is dropped and LF becomes \n, so a CRLF ends up as a single \n.
            Return s.Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "").Replace(vbLf, "\n")
        End Function

        ' ───────────── 하드코딩 샘플 ─────────────

        ''' <summary>
        ''' 학년행사 데이터 — 1~6학년 각 30건. 행사명 앞에 학년을 붙이고, 날짜를 달력
        ''' 계절에 흩뿌려(1~2월은 다음 해) 사전기간 화면의 여러 달에 행사가 깔리게 한다.
        ''' </summary>
        Private Function BuildHangsa(grade As Integer, yr As String) As DataTable
            Dim dt As New DataTable()
            Dim 컬럼s() As String = {"순번", "날짜", "요일", "행사명", "시작시간", "종료시간", "적용과목", "영역",
                                   "학습주제", "관련영역1", "관련영역2", "관련영역3", "비고", "업무부서", "차시",
                                   "쪽수", "준비물", "평가계획", "학습활동"}
            For Each c In 컬럼s : dt.Columns.Add(c) : Next

            ' 적용과목: 학년별 과목 순환
            Dim 과목s() As String = SubjectCatalog.적용과목목록(grade, False, False)
            Dim 영역s As List(Of String) = LoadSchoolRelAreas(grade)
            Dim names() As String = {
                "학년 다지기", "현장체험학습", "학예 발표회", "진로 탐색의 날", "과학 탐구의 날",
                "독서 골든벨", "생명 존중 교육", "학급 자치 회의", "안전 한마당", "체육 대회",
                "환경 정화 활동", "다문화 이해 교육", "정보통신윤리 교육", "인권 존중 교육", "통일 교육",
                "학부모 공개수업", "봄 소풍", "가을 현장학습", "학년 발표회", "역사 탐방",
                "미술 전시회", "음악 발표회", "글쓰기 대회", "수학 체험전", "나눔의 날",
                "재난 대비 훈련", "성폭력 예방 교육", "약물 오남용 예방", "교통안전 교육", "졸업·수료 준비"}
            ' 월일을 계절순으로 30개. 3~7월, 9~12월, 다음 해 1~2월.
            Dim mds As Integer(,) = {
                {3, 6}, {3, 18}, {3, 27}, {4, 8}, {4, 17},
                {4, 24}, {5, 8}, {5, 15}, {5, 22}, {6, 5},
                {6, 12}, {6, 19}, {7, 3}, {7, 10}, {7, 17},
                {9, 4}, {9, 11}, {9, 18}, {10, 8}, {10, 16},
                {10, 23}, {11, 6}, {11, 13}, {11, 20}, {12, 4},
                {12, 11}, {12, 18}, {1, 15}, {2, 5}, {2, 12}}

            ' A non-numeric year throws here, and the caller reports the error for that grade.
            Dim y As Integer = CInt(yr)
            For i = 0 To 29
                Dim m = mds(i, 0), d = mds(i, 1)
                ' The school year runs from March, so January and February dates belong to the
                ' following calendar year. With yr = 2025, {1, 15} becomes 2026-01-15.
                Dim year2 As Integer = If(m <= 2, y + 1, y)
                Dim rowDate As DateTime
                ' If the month and day do not form a real date, the row falls back to the first of
                ' that month rather than failing the grade.
                Try : rowDate = New DateTime(year2, m, d) : Catch : rowDate = New DateTime(year2, m, 1) : End Try

                ' Start period cycles 1 to 5 and span cycles 1 to 3, so the end period is at most
                ' 7. Any slot that would end past period 6 restarts at period 1. For example, i =
                ' 14 gives start 5 and span 3, so it ends at 7 and is moved to periods 1 to 3.
                Dim sPeriod As Integer = (i Mod 5) + 1
                Dim span As Integer = (i Mod 3) + 1
                If sPeriod + span - 1 > 6 Then sPeriod = 1

                Dim 주제 As String = 과목s(i Mod 과목s.Length)
                ' names holds exactly 30 entries, so index i picks each name once.
                Dim ep As String = CStr(grade) & "학년 " & names(i Mod names.Length)
                Dim r1 As String = "", r2 As String = "", r3 As String = ""
                If 영역s.Count > 0 Then
                    r1 = 영역s(i Mod 영역s.Count)
                    ' The second area is filled only on even rows and only when at least two areas
                    ' exist. The third area is always empty.
                    If 영역s.Count > 1 AndAlso i Mod 2 = 0 Then r2 = 영역s((i + 1) Mod 영역s.Count)
                End If

                dt.Rows.Add((i + 1).ToString(), rowDate.ToString("yyyy-MM-dd"),
                            "월화수목금토일"((CInt(rowDate.DayOfWeek) + 6) Mod 7), ep,
                            sPeriod.ToString(), (sPeriod + span - 1).ToString(), 주제, "",
                            ep, r1, r2, r3, "샘플", "교육과정부", span.ToString(), "", "", "", ep)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' 학년 관련영역 목록 — 관련영역 테이블의 해당 학년 행을 순번 순으로.
        ''' 등록된 게 없으면 기본 풀로 폴백.
        ''' </summary>
        Private Function LoadSchoolRelAreas(grade As Integer) As List(Of String)
            Dim 영역 As New List(Of String)
            Try
                Using con = EasyEduDb.GetConnection()
                    Dim sql As String = "SELECT 영역명 FROM 관련영역 WHERE 학년=" & CStr(grade) & " ORDER BY 순번"
                    Using cmd As New System.Data.SQLite.SQLiteCommand(sql, con)
                        Using rdr = cmd.ExecuteReader()
                            While rdr.Read()
                                Dim v = If(rdr.IsDBNull(0), "", rdr.GetValue(0).ToString().Trim())
                                ' Blank values, "학교자율시간" and repeated names are skipped, and the
                                ' ORDER BY 순번 order is kept.
                                If v <> "" AndAlso v <> "학교자율시간" AndAlso Not 영역.Contains(v) Then 영역.Add(v)
                            End While
                        End Using
                    End Using
                End Using
            Catch : End Try
            If 영역.Count = 0 Then 영역.AddRange(New String() {
                "생활안전", "교통안전", "폭력예방 및 신변보호교육", "약물중독예방",
                "재난안전교육", "성폭력예방교육", "아동학대예방교육", "보건교육", "환경교육", "인권교육"})
            Return 영역
        End Function

        ''' <summary>
        ''' 학교행사 데이터. 적용학년은 전학년('O' 6칸).
        ''' </summary>
        Private Function BuildSchoolHangsa(yr As String) As DataTable
            Dim dt As New DataTable()
            Dim 컬럼s() As String = {"순번", "날짜", "요일", "행사명", "적용학년",
                                   "학년1", "학년2", "학년3", "학년4", "학년5", "학년6",
                                   "시작시간", "종료시간", "적용과목", "영역", "학습주제",
                                   "관련영역1", "관련영역2", "관련영역3", "상세", "업무부서", "비고"}
            For Each c In 컬럼s : dt.Columns.Add(c) : Next
            ' (월, 일, 행사명, 시작교시, 차시수, 적용과목) — 시업식 3월·운동회 4월·축제 10월.
            Dim rows = {New Object() {3, 2, "시업식·입학식", 1, 1, ""},
                        New Object() {4, 20, "봄 운동회", 1, 4, ""},
                        New Object() {10, 15, "학교 축제", 1, 4, ""},
                        New Object() {12, 24, "겨울 나눔의 날", 3, 2, ""},
                        New Object() {4, 21, "과학의 날", 1, 4, "과학"}}
            Dim i = 0
            For Each r In rows
                i += 1
                ' Every school event falls in yr itself. None of them is moved to the next year.
                Dim rowDate As New DateTime(CInt(yr), CInt(r(0)), CInt(r(1)))
                Dim s As Integer = CInt(r(3)), sp As Integer = CInt(r(4))
                ' The end period is start + count - 1. For example, 겨울 나눔의 날 starts at 3 with 2
                ' periods, so it runs from period 3 to 4.
                dt.Rows.Add(i.ToString(), rowDate.ToString("yyyy-MM-dd"),
                            "월화수목금토일"((CInt(rowDate.DayOfWeek) + 6) Mod 7), r(2).ToString(),
                            "전학년", "O", "O", "O", "O", "O", "O",
                            s.ToString(), (s + sp - 1).ToString(), If(r.Length > 5, r(5).ToString(), ""),
                            "", r(2).ToString(), "", "", "", "", "교육과정부", "샘플")
            Next
            Return dt
        End Function

        ''' <summary>
        ''' 비교과 행사 데이터 — 학반아이디로 소유 교사에 매달림(093 포맷).
        ''' 학년·반은 대상학년/대상반 셀로 기록한다.
        ''' </summary>
        Private Function BuildBigyo(u As SampleUser, yr As String) As DataTable
            Dim dt As New DataTable()
            For Each c In {"학반아이디", "담당", "순번", "날짜", "요일", "대상학년", "대상반", "행사명",
                           "적용과목", "시작시간", "종료시간", "학습주제", "관련영역1", "관련영역2",
                           "관련영역3", "시수", "비고"}
                dt.Columns.Add(c)
            Next
            Dim 월 As Integer = 4
            Dim 행사s() As String = Nothing
            Select Case u.Subject
                Case "보건" : 행사s = {"손 씻기 교육", "성장기 건강 관리", "응급처치 배우기"}
                Case "상담" : 행사s = {"또래 관계 이야기", "마음 신호등", "진로 이야기 나누기"}
                Case "급식" : 행사s = {"편식 없는 식습관", "우리 지역 먹거리", "식사 예절 배우기"}
            End Select
            For i = 0 To 행사s.Length - 1
                ' With 월 = 4, the events fall on April 8, 15 and 22.
                Dim d As New DateTime(CInt(yr), 월, 8 + i * 7) ' 한 주 간격으로 흩어놓음
                ' The target grade is 3 + i, so the three events go to grades 3, 4 and 5, class 1,
                ' period 3, with 1 hour each.
                dt.Rows.Add(u.Id, u.Name, (i + 1).ToString(), d.ToString("yyyy-MM-dd"),
                            "월화수목금토일"((CInt(d.DayOfWeek) + 6) Mod 7), (3 + i).ToString(), "1",
                            행사s(i), "", "3", "3", 행사s(i), "", "", "", "1", "샘플")
            Next
            Return dt
        End Function

    End Module

End Namespace
