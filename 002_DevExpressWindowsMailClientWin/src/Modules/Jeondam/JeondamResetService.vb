Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Jeondam
Public Module JeondamResetService
    ' ============================================================
    '  [수동 초기화] 전담교육과정 시간표 — 일괄 백업/초기화/복원 서비스
    '
    '  * 대원칙 C-절대: "빈 칸으로 만들어 저장하는 것"만 한다.
    '    행 자체를 지우는 사면.Del / 삭제신청 / Tuk행삭제는 이 코드 어디에도
    '    없다. (TukTeacher2Save 가 DELETE-then-INSERT 틀을 쓰므로, 줄 수를
    '    보존하려면 빈 칸 줄을 그대로 넘겨 저장해야 한다 — 서버 저장 동듭 필수.)
    '  * 행 단위(줄 단위)로 동작한다. 칸(열) 단위 지정은 하지 않는다.
    '  * 이미 영구 저장된(DB) 시간표를 다룬다. 그리드 저장 버튼과 무관하게,
    '    직접 Tuk조회/전담로드/보조조회 API를 호출해 읽고 빈칸줄로 돌려보낸다.
    '  * EduApiClient 는 건드리지 않고 아래 래퍼를 사용한다.
    ' ============================================================


#Region " […추가 — EduApiClient 기존 래퍼 — 읽기/저장/관리 시간표 초기화] "

    ''' <summary>
    ''' These are the results of 세기: rows holding data for each kind, plus the summed cell count for
    ''' the basic timetable.
    ''' </summary>
    Public Class 셈결과
        Public 전담줄 As Integer
        Public 비교과줄 As Integer
        Public 기본표칸 As Integer
        Public 연간줄 As Integer
    End Class

    Private Function 시험중() As Boolean
        ' Only the exact value "1" turns on a test run. 초기화 and 복원 then return before any server
        ' write.
        Return Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") = "1"
    End Function

    Private Function 값있음(ByVal sisu As String) As Boolean
        If String.IsNullOrEmpty(sisu) Then Return False
        ' Only a part that parses to a positive integer counts, so zero, blanks and text are all
        ' empty. For example, "0", "" and "3" joined by ChrW(2) hold a value, while "0", " " and
        ' "x" do not.
        Dim parts As String() = sisu.Split(ChrW(2))
        Dim i As Integer
        For i = 0 To parts.Length - 1
            Dim t As String = parts(i).Trim()
            Dim n As Integer = 0
            If Integer.TryParse(t, n) AndAlso n > 0 Then Return True
        Next
        Return False
    End Function

    Private Function 전담줄인가(ByVal num As Integer) As Boolean
        Return num >= 0 AndAlso num < 55
    End Function

    Private Function 비교과줄인가(ByVal num As Integer) As Boolean
        ' Numbers 60–69 are neither 전담 nor 비교과, so counting, the reset and the UpdateRows path all
        ' leave them alone.
        Return (num >= 55 AndAlso num <= 59) OrElse (num >= 70 AndAlso num <= 79)
    End Function

    Private Function 연간대상인가(ByVal semester As String, ByVal 학기들 As List(Of String)) As Boolean
        Dim k As String = If(semester, "").Trim()
        ' A blank or "연간" semester is always included, whatever terms are chosen. Choosing only
        ' "1학기" still covers the "", "연간" and "1학기" rows.
        If k = "" OrElse k = "연간" Then Return True
        Return 학기들.Contains(k)
    End Function

    Private Function T2그학기(ByVal sido As String, ByVal school As String, ByVal year As String, ByVal hk As String) _
        As List(Of Dictionary(Of String, String))
        Try
            ' An exception, a null result, or a result tagged with another semester all give
            ' Nothing. Every caller then skips that semester entirely.
            Dim r As Tuple(Of String, List(Of Dictionary(Of String, String))) = _
                EduApiClient.TukTeacher2Load(sido, school, year, hk)
            ' 다른 학기로 흘러가면 빈 것으로 친다 (다른 학기 데듭 사면 금지)
            If r Is Nothing OrElse (If(r.Item1, "") <> hk) Then Return Nothing
            Return r.Item2
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary> [1단계] 서버의 현재 값 — 실제 DB를 센다. 화면·캐시 아님. </summary>
    Public Function 세기(ByVal sido As String, ByVal school As String, ByVal year As String, ByVal 학기들 As List(Of String)) As 셈결과
        Dim 결과 As New 셈결과

        ' [전담 + 비교과] 학기별 Tuk조회 — 데이터 있는 줄만 센다(빈줄 제외).
        Dim hk As String
        For Each hk In 학기들
            Dim rows As List(Of Dictionary(Of String, String)) = T2그학기(sido, school, year, hk)
            If rows Is Nothing Then Continue For
            Dim r As Dictionary(Of String, String)
            For Each r In rows
                Dim num As Integer = 0
                ' A missing or unparsable num stays 0, so the row is counted as a 전담 row.
                Integer.TryParse(If(r.ContainsKey("num"), r("num"), ""), num)
                Dim s As String = If(r.ContainsKey("sisu"), r("sisu"), "")
                ' 전담줄(0~54): 데이터 있거나 과목명이 있으면 센다.
                Dim 전담숫 As Boolean = 전담줄인가(num) AndAlso _
                    (값있음(s) OrElse If(r.ContainsKey("subject"), If(r("subject"), ""), "").Trim() <> "")
                If 전담숫 Then 결과.전담줄 += 1
                ' 비교과줄(55~59·70~79): 데이터 있는 줄만 센다.
                If 비교과줄인가(num) AndAlso 값있음(s) Then 결과.비교과줄 += 1
            Next
        Next

        ' [기본시간표] 보조조회(전담로드) — 해당 학기 것만 센다.
        Try
            ' 기본표칸 sums the server-reported cnt over every listed entry. It does not apply the
            ' semester|teacher dedupe used by 백업 and 초기화.
            Dim plist As List(Of Dictionary(Of String, String)) = EduApiClient.TukPlanTeachers(sido, school, year)
            If plist IsNot Nothing Then
                Dim r As Dictionary(Of String, String)
                For Each r In plist
                    Dim h As String = If(r.ContainsKey("hakki"), r("hakki"), "")
                    If Not 학기들.Contains(h) Then Continue For
                    Dim cnt As Integer = 0
                    Integer.TryParse(If(r.ContainsKey("cnt"), r("cnt"), "0"), cnt)
                    결과.기본표칸 += cnt
                Next
            End If
        Catch
        End Try

        ' [연간시간표] LoadJeondamYear — 데이터 문자열이 빈 문자열("")이면 빈 것.
        Try
            Dim years As List(Of Dictionary(Of String, String)) = EduApiClient.LoadJeondamYear(sido, school, year)
            If years IsNot Nothing Then
                Dim r As Dictionary(Of String, String)
                For Each r In years
                    Dim sem As String = If(r.ContainsKey("학기"), r("학기"), "")
                    If Not 연간대상인가(sem, 학기들) Then Continue For
                    Dim data As String = If(r.ContainsKey("데이터"), If(r("데이터"), ""), "")
                    ' Any non-empty string counts, even one that holds only separators.
                    If data <> "" Then 결과.연간줄 += 1
                Next
            End If
        Catch
        End Try

        Return 결과
    End Function

#End Region


#Region " […추가 — 전담교육과정 시간표 — 일괄 초기화 서비스 (수동)] "

#Region " 1.[1단계] 현재 서버 값 백업 "
    '  - 파일 경로:  {EXE}/백업/{머리}_{날짜_시각}.txt  (디렉토리: 백업)

    ''' <summary> [1단계] 실제 DB를 읽어 탭구분 백업 파일을 쓴다. 파일 경로를 돌려준다(실패 시 빈 문자열). </summary>
    Public Function 백업(ByVal sido As String, ByVal school As String, ByVal year As String, _
                  ByVal 학기들 As List(Of String), ByVal 머리 As String) As String
        ' A failure in the T2 or plan section, in creating the folder or in writing the file
        ' returns "". A failed year section just leaves its lines out of a file that is otherwise
        ' written.
        Try
            Dim dir As String = IO.Path.Combine(Application.StartupPath, "백업")
            IO.Directory.CreateDirectory(dir)
            ' Names are unique only to the second. A second backup with the same 머리 in the same
            ' second replaces the first file.
            Dim path As String = IO.Path.Combine(dir, _
                (머리 & "_" & DateTime.Now.ToString("yyyyMMdd_HHmmss") & ".txt"))

            Dim sb As New StringBuilder()
            ' 백업목록 reads field 4 as the semesters and field 5 as the time, so these six fields
            ' must keep this order.
            sb.AppendLine("[HDR]" & vbTab & sido & vbTab & school & vbTab & year & vbTab & String.Join("+", 학기들.ToArray()) & vbTab & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))

            ' 전담(0~54) + 비교과(55~79, 빈줄 쪽) — Tuk조회 줄을 있는 그대로 적는다.
            Dim hk As String
            For Each hk In 학기들
                Dim t2 As Tuple(Of String, List(Of Dictionary(Of String, String))) = _
                    EduApiClient.TukTeacher2Load(sido, school, year, hk)
                If t2 Is Nothing OrElse (If(t2.Item1, "") <> hk) Then Continue For
                Dim rows As List(Of Dictionary(Of String, String)) = t2.Item2
                If rows Is Nothing Then Continue For
                Dim r As Dictionary(Of String, String)
                For Each r In rows
                    ' 복원 reads this field order back. sisu must stay last, because restore rejoins
                    ' everything from the eleventh field onward with tabs.
                    sb.AppendLine("[T2]" & vbTab & hk & vbTab & _
                        (If(r.ContainsKey("num"), r("num"), "")) & vbTab & _
                        (If(r.ContainsKey("id"), r("id"), "")) & vbTab & _
                        (If(r.ContainsKey("jname"), r("jname"), "")) & vbTab & _
                        (If(r.ContainsKey("subject"), r("subject"), "")) & vbTab & _
                        (If(r.ContainsKey("grade"), r("grade"), "")) & vbTab & _
                        (If(r.ContainsKey("timeNum"), r("timeNum"), "")) & vbTab & _
                        (If(r.ContainsKey("makeName"), r("makeName"), "")) & vbTab & _
                        (If(r.ContainsKey("makeTime"), r("makeTime"), "")) & vbTab & _
                        (If(r.ContainsKey("sisu"), r("sisu"), "")))
                Next
            Next

            ' [기본시간표] 교사마다 TukPlanLoad — 칸 하나가 한 줄이다.
            Try
                Dim plist As List(Of Dictionary(Of String, String)) = EduApiClient.TukPlanTeachers(sido, school, year)
                If plist IsNot Nothing Then
                    Dim seen As New HashSet(Of String)
                    Dim r As Dictionary(Of String, String)
                    For Each r In plist
                        Dim h As String = If(r.ContainsKey("hakki"), r("hakki"), "")
                        Dim tc As String = If(r.ContainsKey("teacher"), r("teacher"), "")
                        Dim tn As String = If(r.ContainsKey("tname"), r("tname"), "")
                        If Not 학기들.Contains(h) OrElse tc = "" Then Continue For
                        If Not seen.Add(h & "|" & tc) Then Continue For
                        Dim rows As List(Of Dictionary(Of String, String)) = EduApiClient.TukPlanLoad(sido, school, year, h, tc)
                        If rows Is Nothing Then Continue For
                        Dim rr As Dictionary(Of String, String)
                        For Each rr In rows
                            ' These keys are read without checks. If one is missing, the exception
                            ' is passed on by the Catch below, and no file is written.
                            sb.AppendLine("[PLAN]" & vbTab & h & vbTab & tc & vbTab & tn & vbTab & _
                                rr("day") & vbTab & rr("time") & vbTab & rr("subject") & vbTab & _
                                rr("grade") & vbTab & rr("cls") & vbTab & rr("room"))
                        Next
                    Next
                End If
            Catch
                Throw
            End Try

            ' [연간시간표] LoadJeondamYear — 값 문자열 그대로.
            Try
                Dim years As List(Of Dictionary(Of String, String)) = EduApiClient.LoadJeondamYear(sido, school, year)
                If years IsNot Nothing Then
                    Dim r As Dictionary(Of String, String)
                    For Each r In years
                        Dim sem As String = If(r.ContainsKey("학기"), r("학기"), "")
                        If Not 연간대상인가(sem, 학기들) Then Continue For
                        Dim data As String = If(r.ContainsKey("데이터"), If(r("데이터"), ""), "")
                        sb.AppendLine("[YEAR]" & vbTab & sem & vbTab & _
                            (If(r.ContainsKey("교사명"), r("교사명"), "")) & vbTab & _
                            (If(r.ContainsKey("학년"), r("학년"), "")) & vbTab & _
                            (If(r.ContainsKey("반"), r("반"), "")) & vbTab & _
                            Convert.ToBase64String(Encoding.UTF8.GetBytes(data)))
                    Next
                End If
            Catch
            End Try

            ' The file is written with a BOM. ReadLines and ReadAllLines detect it, so the first
            ' line still starts with "[HDR]" when read back.
            IO.File.WriteAllText(path, sb.ToString(), New UTF8Encoding(True))
            Return path
        Catch
            Return ""
        End Try
    End Function

#End Region


#Region " 4.[4단계] 실행 — '빈 칸으로 만든다' (행 삭제는 절대 안 함) "
    ' 선택된 대상에 한해, 빈 줄로 돌려보낸다. '행 자체를 지우는' 사면.Del / 삭제신청 /
    ' Tuk행삭제 / 학급모델 계열은 이 코드에 일체 사용하지 않는다.
    '   * TukTeacher2Save(전담) 은 DELETE-then-INSERT 라서 줄 수 보존을 위해 빈
    '     줄(전부 빈 칸)을 그대로 넘긴다 — 서버 저장 동듭 필수.
    '   * TukTeacher2UpdateRows(비교과) 는 그 줄에 빈 칸을 직접 쓰는 '줄 갱신'.
    '   * 기본시간표(TukPlanSave)·연간(SaveJeondamYear) 은 '해당 칸에 빈 값'.

    Public Function 초기화(ByVal sido As String, ByVal school As String, ByVal year As String, _
                  ByVal 학기들 As List(Of String), _
                  ByVal 전담 As Boolean, ByVal 비교과 As Boolean, _
                  ByVal 기본표 As Boolean, ByVal 연간 As Boolean) As String
        ' 시험 실행(EASYEDU_TESTRUN=1)이면 실제 서버 저장을 하지 않는다.
        If 시험중() Then
            Return "시험 실행이라 서버에 쓰지 않았습니다."
        End If

        Dim sb As New StringBuilder()
        Dim today As String = DateTime.Now.ToString("yyyy-MM-dd")
        Dim me_id As String = AppSettings.외부아이디()
        ' These are 95 empty fields joined by ChrW(2), which makes 94 separators. 값있음 returns
        ' False for it, so blanked rows read as empty in later counts.
        Dim blank95 As String = String.Join(ChrW(2), Enumerable.Repeat("", 95))

        ' ---- [4.1단계] 전담 (+ 비교과 체크 시 비교과 빈 줄 포함) ----
        If 전담 OrElse 비교과 Then
            Dim hk As String
            For Each hk In 학기들
                Dim rows As List(Of Dictionary(Of String, String)) = T2그학기(sido, school, year, hk)
                If rows Is Nothing Then Continue For

                If 전담 Then
                    ' 전담: 0~54 + (체크 시) 55~79 도 모두 "빈 줄"로 모아 DELETE-then-INSERT.
                    Dim outList As New List(Of Dictionary(Of String, String))
                    Dim 비운줄 As Integer = 0
                    Dim r As Dictionary(Of String, String)
                    For Each r In rows
                        Dim num As Integer = 0
                        ' A missing or unparsable num leaves 0, so such a row is blanked as 전담 row
                        ' 0 and sent back with num "0".
                        Integer.TryParse(If(r.ContainsKey("num"), r("num"), ""), num)
                        Dim rr As New Dictionary(Of String, String)
                        rr.Add("num", num.ToString())
                        rr.Add("id", If(r.ContainsKey("id"), r("id"), ""))
                        rr.Add("jname", If(r.ContainsKey("jname"), r("jname"), ""))
                        ' sCount, gCount and desc are always sent empty. The backup does not keep
                        ' them either, and 복원 rebuilds them as "".
                        rr.Add("sCount", "")
                        rr.Add("gCount", "")
                        rr.Add("desc", "")
                        rr.Add("subject", If(r.ContainsKey("subject"), r("subject"), ""))
                        rr.Add("grade", If(r.ContainsKey("grade"), r("grade"), ""))
                        rr.Add("timeNum", If(r.ContainsKey("timeNum"), r("timeNum"), ""))
                        rr.Add("makeName", If(r.ContainsKey("makeName"), r("makeName"), ""))
                        rr.Add("makeTime", If(r.ContainsKey("makeTime"), r("makeTime"), ""))
                        rr.Add("sisu", If(r.ContainsKey("sisu"), r("sisu"), ""))

                        If 전담줄인가(num) Then
                            ' 비운줄 counts only rows that held data, matching 세기. Rows that were
                            ' already empty are still rewritten.
                            If 값있음(rr("sisu")) OrElse If(rr("subject"), "").Trim() <> "" Then 비운줄 += 1
                            rr("sisu") = blank95
                            rr("subject") = ""
                            rr("grade") = ""
                            rr("timeNum") = ""
                            ' Blanked rows are stamped with the current user and today's date.
                            ' Other rows keep their own makeName and makeTime.
                            rr("makeName") = me_id
                            rr("makeTime") = today
                        End If
                        If 비교과 AndAlso 비교과줄인가(num) Then
                            If 값있음(rr("sisu")) Then 비운줄 += 1
                            rr("sisu") = blank95
                            rr("makeName") = me_id
                            rr("makeTime") = today
                        End If
                        ' Every row is added back, changed or not, because TukTeacher2Save deletes
                        ' and then inserts. A row left out of outList would disappear from the
                        ' server. Rows 55–79 when 비교과 is unchecked, and rows 60–69 always, go back
                        ' unchanged.
                        outList.Add(rr)
                    Next
                    Dim rc As Integer = EduApiClient.TukTeacher2Save(sido, school, year, hk, outList)
                    ' rc >= 0 is read as success. The reported number is how many rows were
                    ' cleared, not how many were sent.
                    sb.AppendLine(hk & " 전담" & If(비교과, "·비교과", "") & ": " & _
                        If(rc >= 0, 비운줄 & "줄 비움", "실패"))
                Else
                    ' 비교과만(55~59·70~79 줄 빈 줄로 UpdateRows).
                    Dim upRows As New List(Of Dictionary(Of String, String))
                    Dim r As Dictionary(Of String, String)
                    For Each r In rows
                        Dim num As Integer = 0
                        Integer.TryParse(If(r.ContainsKey("num"), r("num"), ""), num)
                        If Not 비교과줄인가(num) Then Continue For
                        ' Rows that are already empty are not sent, so a semester with nothing to
                        ' clear makes no server call.
                        If Not 값있음(If(r.ContainsKey("sisu"), r("sisu"), "")) Then Continue For
                        Dim u As New Dictionary(Of String, String)
                        u.Add("num", num.ToString())
                        u.Add("sisu", blank95)
                        u.Add("makeName", me_id)
                        u.Add("makeTime", today)
                        upRows.Add(u)
                    Next
                    If upRows.Count > 0 Then
                        Dim rc As Integer = EduApiClient.TukTeacher2UpdateRows(sido, school, year, hk, upRows)
                        sb.AppendLine(hk & " 비교과: " & If(rc >= 0, upRows.Count & "줄 비움", "실패"))
                    Else
                        sb.AppendLine(hk & " 비교과: 비울 것 없음")
                    End If
                End If
            Next
        End If

        ' ---- [4.2단계] 기본시간표 — 교사마다 빈 값으로 TukPlanSave 호출.
        '   TukPlanSave 는 교사당 DELETE-then-INSERT 라서 빈 칸을 넘기면 칸이 빈칸
        '   으로 덮여진다.
        If 기본표 Then
            Try
                Dim plist As List(Of Dictionary(Of String, String)) = EduApiClient.TukPlanTeachers(sido, school, year)
                Dim count As Integer = 0
                If plist IsNot Nothing Then
                    Dim seen As New HashSet(Of String)
                    Dim r As Dictionary(Of String, String)
                    For Each r In plist
                        Dim h As String = If(r.ContainsKey("hakki"), r("hakki"), "")
                        Dim tc As String = If(r.ContainsKey("teacher"), r("teacher"), "")
                        If Not 학기들.Contains(h) OrElse tc = "" Then Continue For
                        ' plist can list the same semester and teacher more than once, and one
                        ' save per pair is enough.
                        If Not seen.Add(h & "|" & tc) Then Continue For
                        ' With an empty list, the delete-then-insert leaves this teacher's basic
                        ' timetable with no cells.
                        Dim rc As Integer = EduApiClient.TukPlanSave(sido, school, year, h, tc, _
                            If(r.ContainsKey("tname"), r("tname"), ""), me_id, today, New List(Of Dictionary(Of String, String)))
                        ' count is the number of teachers whose save returned rc >= 0. Failures
                        ' are not reported one by one.
                        If rc >= 0 Then count += 1
                    Next
                End If
                sb.AppendLine("기본시간표: " & count & "명분 비움")
            Catch ex As Exception
                sb.AppendLine("기본시간표: 실패(" & ex.Message & ")")
            End Try
        End If

        ' ---- [4.3단계] 연간시간표 — 학기·교사 한 줄마다 빈 "데이터".
        '   보조조회(LoadJeondamYear의 데이터문자열)에서 빈 줄("")로 토스. 빈 문자
        '   열("")만 넘긴다.
        If 연간 Then
            Try
                Dim years As List(Of Dictionary(Of String, String)) = EduApiClient.LoadJeondamYear(sido, school, year)
                Dim outList As New List(Of Dictionary(Of String, String))
                Dim seen As New HashSet(Of String)
                If years IsNot Nothing Then
                    Dim r As Dictionary(Of String, String)
                    For Each r In years
                        Dim sem As String = If(r.ContainsKey("학기"), r("학기"), "")
                        Dim tch As String = If(r.ContainsKey("교사명"), r("교사명"), "")
                        If Not 연간대상인가(sem, 학기들) Then Continue For
                        ' One entry is sent per semester and teacher, with hak and ban empty.
                        If Not seen.Add(sem & "|" & tch) Then Continue For
                        Dim oo As New Dictionary(Of String, String)
                        oo.Add("hak", "")
                        oo.Add("ban", "")
                        oo.Add("semester", sem)
                        oo.Add("teacher", tch)
                        oo.Add("data", "")
                        outList.Add(oo)
                    Next
                End If
                If outList.Count > 0 Then
                    Dim ok As Nullable(Of Boolean) = EduApiClient.SaveJeondamYear(sido, school, year, _
                        DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"), outList)
                    ' A null result counts as failure, the same as False.
                    sb.AppendLine("연간시간표: " & If(ok.HasValue AndAlso ok.Value, outList.Count & "(학기·교사)분 비움", "실패"))
                Else
                    sb.AppendLine("연간시간표: 비울 것 없음")
                End If
            Catch ex As Exception
                sb.AppendLine("연간시간표: 실패(" & ex.Message & ")")
            End Try
        End If

        Return sb.ToString().TrimEnd()
    End Function

#End Region


#Region " 3.[3단계] 복원 (백업 파일 읽기 — 되돌리기 전용) "
    ' 백업 txt를 다시 읽어 서버에 되돌린다. 백업 파일 포맷은 1단계[백업()]과 같다(탭구분).
    ' 행·칸 단위 모두 백업된 그대로 돌려보낸다.
    '   * [T2]/[PLAN] 행 : 학기·교사별로 백업된 상태(빈 줄 포함)를 그대로
    '     TukTeacher2Save/TukPlanSave 에 넘겨 복구한다(저장 기능 == 복구 기능).
    '   * [YEAR] 행 : 백업 시 Base64 로 묶은 값을 풀어 넘긴다.

''' <summary> [1단계] 백업() 결과 목록 — (전체경로, 표시이름) 최신 순. </summary>
Public Function 백업목록() As List(Of Tuple(Of String, String))
    Dim result As New List(Of Tuple(Of String, String))
    Try
        Dim dir As String = IO.Path.Combine(Application.StartupPath, "백업")
        If Not IO.Directory.Exists(dir) Then Return result
        ' Only files whose names start with "207" are listed. Sorting is by file name, so
        ' newest-first holds only among files that share the same prefix.
        For Each p As String In IO.Directory.GetFiles(dir, "207*.txt").OrderByDescending(Function(x) x)
            Dim nm As String = IO.Path.GetFileNameWithoutExtension(p)
            ' 표시용: 첫 줄[HDR]에서 시각·학기를 풀고 줄 수를 붙임
            Try
                Dim first As String = IO.File.ReadLines(p).FirstOrDefault()
                If first IsNot Nothing AndAlso first.StartsWith("[HDR]") Then
                    Dim f As String() = first.Split(ControlChars.Tab)
                    ' One is subtracted for the header line. The file is read a second time to
                    ' count.
                    Dim lineCount As Integer = IO.File.ReadLines(p).Count() - 1
                    If f.Length >= 6 Then
                        nm = f(5) & "  ·  " & f(4) & "  ·  " & lineCount & "줄"
                    End If
                End If
            Catch
            End Try
            result.Add(Tuple.Create(p, nm))
        Next
    Catch
    End Try
    Return result
End Function

''' <summary> [1단계] backupPath 백업 txt를 읽어 실제 서버를 되돌린다. (되돌리기 전용 기능) </summary>
Public Function 복원(ByVal sido As String, ByVal school As String, ByVal year As String, _
                        ByVal backupPath As String) As String
    ' 시험 실행(EASYEDU_TESTRUN=1)이면 실제 서버 저장을 하지 않는다.
    If 시험중() Then
        Return "시험 실행이라 서버에 쓰지 않았습니다."
    End If

    Try
        Dim lines As String() = IO.File.ReadAllLines(backupPath)
        ' 학기·교사 단위로 행을 묶는다.
        Dim t2Groups As New Dictionary(Of String, List(Of Dictionary(Of String, String)))   ' 학기 -> [전담줄...]
        Dim planGroups As New Dictionary(Of String, List(Of Dictionary(Of String, String)))  ' 학기|교사 -> [칸...]
        Dim planTName As New Dictionary(Of String, String)                                   ' 학기|교사 -> tName
        Dim planYears As New List(Of Dictionary(Of String, String))                           ' [YEAR] 행들
        Dim hakkiSet As New HashSet(Of String)

        Dim i As Integer
        For i = 0 To lines.Length - 1
            Dim parts As String() = lines(i).Split(ControlChars.Tab)
            ' The target sido, school and year come from the arguments. The [HDR] line must match
            ' them, and only the three other tags are acted on.
            Select Case parts(0)
                Case "[HDR]"
                    If parts.Length >= 4 AndAlso (parts(1) <> sido OrElse parts(2) <> school OrElse parts(3) <> year) Then
                        Return "복원 중 오류: 백업의 학교·연도가 현재와 다릅니다."
                    End If
                Case "[T2]"
                    ' [T2] 학기 num id jname subject grade timeNum makeName makeTime sisu...
                    If parts.Length < 11 Then Continue For
                    Dim h As String = parts(1)
                    hakkiSet.Add(h)
                    If Not t2Groups.ContainsKey(h) Then t2Groups(h) = New List(Of Dictionary(Of String, String))
                    Dim r As New Dictionary(Of String, String)
                    r.Add("num", parts(2)) : r.Add("id", parts(3)) : r.Add("jname", parts(4))
                    r.Add("sCount", "") : r.Add("subject", parts(5)) : r.Add("gCount", "") : r.Add("grade", parts(6))
                    r.Add("timeNum", parts(7)) : r.Add("desc", "") : r.Add("makeName", parts(8)) : r.Add("makeTime", parts(9))
                    ' sisu 는 0x02 구분 묶음 — 혹시 탭이 섞여 갈라졌으면 탭으로 다시 잇는다.
                    r.Add("sisu", String.Join(vbTab, parts.Skip(10)))
                    t2Groups(h).Add(r)
                Case "[PLAN]"
                    ' [PLAN] 학기 teacher tName day time subject grade cls room
                    If parts.Length < 10 Then Continue For
                    Dim key As String = parts(1) & "|" & parts(2)
                    hakkiSet.Add(parts(1))
                    If Not planGroups.ContainsKey(key) Then planGroups(key) = New List(Of Dictionary(Of String, String))
                    ' If a pair appears with different names, the name on the last line is used.
                    planTName(key) = parts(3)
                    planGroups(key).Add(New Dictionary(Of String, String) From {
                        {"day", parts(4)}, {"time", parts(5)}, {"subject", parts(6)},
                        {"grade", parts(7)}, {"cls", parts(8)}, {"room", parts(9)}})
                Case "[YEAR]"
                    ' [YEAR] 학기 teacher hak ban data(Base64)
                    If parts.Length < 6 Then Continue For
                    hakkiSet.Add(parts(1))
                    Dim yearData As String = ""
                    Try
                        ' A field that fails to decode restores that entry with an empty 데이터.
                        yearData = Encoding.UTF8.GetString(Convert.FromBase64String(parts(5)))
                    Catch
                    End Try
                    planYears.Add(New Dictionary(Of String, String) From {
                        {"hak", parts(3)}, {"ban", parts(4)}, {"semester", parts(1)},
                        {"teacher", parts(2)}, {"data", yearData}})
            End Select
        Next

        Dim hakkiList As List(Of String)
        ' These semesters only scope the pre-restore backup below. That backup runs before any
        ' write and its result is ignored, so restore goes on even if it returned an empty path.
        If hakkiSet.Count > 0 Then
            hakkiList = hakkiSet.ToList()
        Else
            ' With no usable lines, the pre-restore backup still covers both semesters.
            hakkiList = New List(Of String)() : hakkiList.Add("1학기") : hakkiList.Add("2학기")
        End If

        ' 되돌리기 직전 상태를 먼저 백업
        백업(sido, school, year, hakkiList, "207복원전")

        Dim sb As New StringBuilder()
        Dim today As String = DateTime.Now.ToString("yyyy-MM-dd")
        Dim me_id As String = AppSettings.외부아이디()

        ' [T2] 행 재구성: 평문이 아니라 백업 행 자체를 그대로 돌려보냄(빈 줄 포함).
        ' 빈 줄이라도 서버의 DELETE-then-INSERT 가 그 줄 자리를 비운다 — 저장==복원.
        Dim gKey As String
        ' Only semesters present as [T2] lines are rewritten. A semester with no lines in the file
        ' keeps its current server rows.
        For Each gKey In t2Groups.Keys
            Dim rc As Integer = EduApiClient.TukTeacher2Save(sido, school, year, gKey, t2Groups(gKey))
            sb.AppendLine("전담·비교과 " & gKey & ": " & If(rc >= 0, t2Groups(gKey).Count & "줄 복원", "실패"))
        Next

        ' [PLAN] 행 재구성: 교사마다 모은 칸들로 TukPlanSave 한 번.
        Dim pKey As String
        ' Only semester|teacher pairs found in the file are saved, and teachers with no [PLAN]
        ' lines stay as they are. These saves are stamped with the current user and today, while
        ' [T2] rows keep the backed-up makeName and makeTime.
        For Each pKey In planGroups.Keys
            Dim h As String = pKey.Split("|"c)(0)
            Dim tc As String = pKey.Split("|"c)(1)
            Dim rc As Integer = EduApiClient.TukPlanSave(sido, school, year, h, tc, _
                If(planTName.ContainsKey(pKey), planTName(pKey), ""), _
                me_id, today, planGroups(pKey))
            If rc < 0 Then sb.AppendLine("기본시간표 " & tc & "(" & h & "): 실패")
        Next
        If planGroups.Count > 0 Then sb.AppendLine("기본시간표: " & planGroups.Count & "(학기·교사)분 복원")

        ' [YEAR] 행 → SaveJeondamYear
        If planYears.Count > 0 Then
            Dim ok As Nullable(Of Boolean) = EduApiClient.SaveJeondamYear(sido, school, year, _
                DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"), planYears)
            sb.AppendLine("연간시간표: " & If(ok.HasValue AndAlso ok.Value, planYears.Count & "줄 복원", "실패"))
        End If
        ' This is reached when the file had no recognised lines, including a file that holds only
        ' a header.
        If sb.Length = 0 Then sb.AppendLine("복원할 줄이 없습니다(빈 백업).")
        Return sb.ToString().TrimEnd()
    Catch ex As Exception
        Return "복원 중 오류: " & ex.Message
    End Try
End Function

#End Region

#End Region

End Module
End Namespace
