Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Jeondam

' ============================================================
' [전담] 작년 전담 배정 — 작년 시간표에서 '제대로 짜인 것'만 골라 옮겨 오기
'  - 작년 전담 명부(tuk_teacher)에서 이름·슬롯·과목을 읽고,
'  - 저장 정보(tuk_teacher2)가 있으면 그 반배정 시수를, 없으면 작년 시간표(tuk_plan)의
'    칸을 세어 학년·반별 시수를 구합니다.
'  - 같은 자리(과목+학년+반)가 둘에게 겹치면 더 늦게 저장된 쪽을 남기고
'    다른 쪽은 추천에서 뺍니다.
'  - 읽기전용으로 먼저 결과를 보여준 뒤, 확인된 것만 올해로 옮깁니다.
' ============================================================

Public Module JeondamLastYear

    ' 시수 합이 이보다 적으면 '짜다 만 것'으로 보고 추천에서 뺀다
    Public Const 연습으로볼시수 As Integer = 5

    ''' <summary>지난해. 기준연도(AppSettings.gYear)의 바로 전 해.</summary>
    Public Function 지난해() As String
        Dim y As Integer = 0
        ' A year of 2000 or below, or one that cannot be parsed, falls back to the clock. For
        ' example, "2025" gives "2024".
        If Integer.TryParse(If(AppSettings.gYear, "").Trim(), y) AndAlso y > 2000 Then Return (y - 1).ToString()
        Return (Date.Now.Year - 1).ToString()
    End Function

    Public Class 작년교사
        Public 슬롯 As String = ""        ' 작년 명부의 슬롯(D 등) — tuk_plan 조회에 씀
        Public 번호 As Integer = 0
        Public 이름 As String = ""
        Public 과목들 As New List(Of String)         ' 가르친 과목들(중복 없이)
        Public 반별 As New Dictionary(Of Integer, Dictionary(Of Integer, Integer)) ' 학년 → (반 → 그 반에서 가르친 시수)
        Public 시수합 As Integer = 0
        Public 저장한이 As String = ""   ' 마지막에 저장한 사람(tuk_teacher2.makeName)
        Public 저장시각 As String = ""   ' 마지막 저장 시각(tuk_teacher2.makeTime)
        Public 추천 As Boolean = False    ' 추천 탭에 올려 줄지
        Public 뺀까닭 As String = ""      ' 추천에서 뺐다면 까닭

        ''' <summary>맡았던 학년 목록(시수가 있는 학년)</summary>
        Public Function 학년들() As List(Of Integer)
            ' A grade counts only if at least one of its classes has positive hours.
            Return 반별.Where(Function(kv) kv.Value.Values.Any(Function(v) v > 0)) _
                        .Select(Function(kv) kv.Key).OrderBy(Function(g) g).ToList()
        End Function

        Public Function 과목글() As String
            Return String.Join(", ", 과목들.Where(Function(x) Not String.IsNullOrWhiteSpace(x)))
        End Function

        Public Function 학년글() As String
            Dim gs = 학년들()
            If gs.Count = 0 Then Return ""
            Return String.Join(",", gs) & "학년"
        End Function
    End Class

    Public Class 읽기결과
        Public 성공 As Boolean = False
        Public 오류 As String = ""
        Public 연도 As String = ""
        Public 학기 As String = ""
        Public 교사들 As New List(Of 작년교사)
        Public 올해인원 As Integer = 0   ' 올해 담당선생님 명단의 사람 수(추천 개수 목표)
        Public 말 As New List(Of String)  ' 화면에 올릴 풀이

        Public Function 추천된것() As List(Of 작년교사)
            Return 교사들.Where(Function(t) t.추천).ToList()
        End Function
    End Class

    ' ─────────────── 추천·맞춤 ───────────────
    ' 작년에 제대로 짜인 전담을 추천하고(짜다 만 것·겹친 자리 뺌), 올해 명부와 짝을 짓는다.
    '  - 짝: 작년 사람 ↔ 올해 선생님. 이름이 같으면 짝이 만들어진다.
    '  - 이름이 다르면 같은 과목을 맡을 올해 분을 짝 붙인다.
    '  - 그래도 남으면 빈 자리에 차례대로 붙이고, 모자라면 담지 못한 것으로 알린다.

    ''' <summary>짝. 작년 선생님 한 분과 그 짝이 된 올해 선생님.</summary>
    Public Class 짝
        Public 작년 As 작년교사
        Public 올해이름 As String = ""
        Public 붙인길 As String = ""    ' "작년에 이어 그대로" "같은 과목을 맡으실 분께" "빈 자리에 차례대로"
    End Class

    ''' <summary>추천·맞춤 결과.</summary>
    Public Class 맞춤결과
        Public 짝들 As New List(Of 짝)
        Public 못담음 As New List(Of 작년교사)   ' 올해 선생님이 모자라 담지 못한 작년 선생님
        Public 빈손 As New List(Of String)       ' 붙일 선생님이 없어 새로 짜셔야 할 올해 분
        Public 말 As New List(Of String)
    End Class

    ''' <summary>작년 명부(tuk_teacher)와 작년 시간표(tuk_plan)를 읽는다. 읽기 전용.</summary>
    Public Function 읽기(sido As String, school As String, Optional 연도 As String = "", Optional 학기 As String = "1학기") As 읽기결과
        Dim R As New 읽기결과
        R.학기 = If(String.IsNullOrWhiteSpace(학기), "1학기", 학기)
        R.연도 = If(String.IsNullOrWhiteSpace(연도), 지난해(), 연도)    ' 기본 = 기준연도의 바로 전 해

        If String.IsNullOrWhiteSpace(sido) OrElse String.IsNullOrWhiteSpace(school) Then
            R.오류 = "학교 정보가 없습니다." : Return R
        End If

        Try
            ' 1) 작년 명부
            Dim 명부 As List(Of Dictionary(Of String, String)) = EduApiClient.TukTeacherLoad(sido, school, R.연도)
            ' Nothing means the server read failed. An empty list is a successful read with no
            ' teachers.
            If 명부 Is Nothing Then R.오류 = R.연도 & "학년도 자료를 읽지 못했습니다(서버)." : Return R

            ' 2) 작년 명부 보강(누가 저장했나, 반배정 sisu)을 읽어 둔다
            Dim 보강 = EduApiClient.TukTeacher2Load(sido, school, R.연도, R.학기)
            Dim 보강들 As New Dictionary(Of Integer, Dictionary(Of String, String))  ' num → tuk_teacher2 칸
            If 보강 IsNot Nothing AndAlso 보강.Item2 IsNot Nothing Then
                For Each d In 보강.Item2
                    ' A missing or non-numeric num is skipped. With a duplicate num, the later row
                    ' replaces the earlier one.
                    Dim n As Integer = 0 : Integer.TryParse(If(d.ContainsKey("num"), d("num"), "0"), n)
                    If n > 0 Then 보강들(n) = d
                Next
            End If

            Dim idx As Integer = 0
            For Each e In 명부
                ' The counter advances before blank names are skipped. Fallback numbers therefore
                ' stay equal to the row position in the roster.
                idx += 1
                Dim nm As String = If(e.ContainsKey("name"), If(e("name"), ""), "")
                nm = nm.Trim()
                If nm = "" Then Continue For

                Dim T As New 작년교사
                T.슬롯 = If(e.ContainsKey("id"), If(e("id"), ""), "")
                T.번호 = 슬롯번호(T.슬롯, idx)
                T.이름 = nm

                ' 과목 목록
                Dim subs As String = If(e.ContainsKey("subjects"), If(e("subjects"), ""), "")
                For Each s In subs.Split(","c)
                    Dim s2 = s.Trim()
                    If s2 <> "" AndAlso Not T.과목들.Contains(s2) Then T.과목들.Add(s2)
                Next


                ' 보강이 있으면 저장 정보·반배정을 얹는다(작년 마지막에 저장한 사람의 화면).
                '   없으면 아래 '시간표에서 세기'가 되살려 준다.
                If 보강들.ContainsKey(T.번호) Then
                    Dim d = 보강들(T.번호)
                    T.저장한이 = If(d.ContainsKey("makeName"), If(d("makeName"), ""), "")
                    T.저장시각 = If(d.ContainsKey("makeTime"), If(d("makeTime"), ""), "")
                    T.반별 = 시수풀기(If(d.ContainsKey("sisu"), d("sisu"), ""))
                    T.시수합 = T.반별.Values.SelectMany(Function(v) v.Values).Where(Function(v) v > 0).Sum()
                End If

                ' 끝까지 시수가 없으면 시간표(tuk_plan)에서 직접 센다.
                '   명부 저장 칸(tuk_teacher2)이 없어도 수업 칸(tuk_plan)이 있으면
                '   누가 무엇을 몇 반에서 가르쳤는지 알 수 있다.
                If T.시수합 <= 0 Then 시간표에서세기(sido, school, R.연도, R.학기, T)

                R.교사들.Add(T)
            Next

            ' 이 학기에서 아무 칸도 잡히지 않았다면 다른 학기 시간표를 본다.
            '   잡히면 그 학기로 바꿔 보여 준다.
            If R.교사들.All(Function(x) x.시수합 <= 0) Then
                Dim 다른학기 = If(R.학기 = "1학기", "2학기", "1학기")
                Dim 다른에서잡힘 As Boolean = False
                For Each t In R.교사들
                    시간표에서세기(sido, school, R.연도, 다른학기, t)
                    If t.시수합 > 0 Then 다른에서잡힘 = True
                Next
                If 다른에서잡힘 Then
                    R.학기 = 다른학기
                    R.말.Add(String.Format("{0}학년도는 {1} 시간표만 있어 그것을 읽었습니다.", R.연도, 다른학기))
                End If
            End If

            R.성공 = True
            ' An empty roster still counts as success. The note explains why the list is empty.
            If R.교사들.Count = 0 Then R.말.Add(R.연도 & "학년도에 담긴 전담이 없습니다.")
        Catch ex As Exception
            R.오류 = "읽는 중 오류: " & ex.Message
        End Try
        Return R
    End Function

    ''' <summary>읽어 온 작년 명부에서 '짜다 만 것'과 겹친 자리를 뺀다.
    ''' 빼는 기준은 전부 사람에게 보이는 말로 풀어 놓는다.
    ''' 올해인원이 정해져 있으면 사람 수를 그 안에 맞춘다.</summary>
    Public Sub 추천고르기(R As 읽기결과, 올해인원 As Integer)
        If R Is Nothing OrElse R.교사들 Is Nothing Then Return
        ' A negative count becomes 0, and 0 skips the final step that trims to this year's count.
        R.올해인원 = Math.Max(0, 올해인원)
        ' This clears any notes 읽기 added, including the notice that it switched semester.
        R.말.Clear()

        ' 1단계 — 전부 추천 후보로 올린다
        For Each t In R.교사들
            ' Every flag is reset, so calling this again with a different count starts from
            ' scratch.
            t.추천 = True : t.뺀까닭 = ""
        Next

        ' 2단계 — 맡은 학년이 없거나 시수가 너무 적은, 짜다 만 것은 뺀다.
        Dim 덜됨 As Integer = 0
        For Each t In R.교사들
            If t.학년들().Count = 0 Then
                t.추천 = False : t.뺀까닭 = "맡은 학년이 없습니다" : 덜됨 += 1
            ElseIf t.시수합 < 연습으로볼시수 Then
                t.추천 = False : t.뺀까닭 = t.시수합 & "시간뿐입니다(짜다 만 것으로 보입니다)" : 덜됨 += 1
            End If
        Next
        If 덜됨 > 0 Then R.말.Add(String.Format("짜다 만 것으로 보이는 {0}명을 뺐습니다.", 덜됨))

        ' 3단계 — 같은 자리 겹침. 같은 과목·학년·반을 둘이 맡았으면 '나중에 저장한 쪽'을 남긴다.
        '   두 사람의 시수 합이 그 과목의 한 반 표준시수 이내면 겹침으로 보지 않는다.
        Dim 자리들 As New Dictionary(Of String, 작년교사)
        Dim 겹친사람들 As New List(Of String)
        ' Iterate over a snapshot, because 추천 is switched off during the loop. Teachers dropped
        ' here are still walked, and they still claim seats.
        For Each t In R.교사들.Where(Function(x) x.추천).ToList()
            For Each 과목 In t.과목들
                For Each kv In t.반별
                    For Each ss In kv.Value
                        If ss.Value <= 0 Then Continue For
                        Dim 자리 As String = 과목 & "|" & kv.Key & "|" & ss.Key
                        If Not 자리들.ContainsKey(자리) Then
                            자리들(자리) = t
                        Else
                            Dim 먼저 = 자리들(자리)
                            If 먼저 Is t Then Continue For
                            ' This is only the current teacher's hours in this seat. The earlier
                            ' holder's share is added through 먼저자리.
                            Dim 합 = ss.Value
                            Dim 먼저자리 As Integer = 0
                            If 먼저.반별.ContainsKey(kv.Key) AndAlso 먼저.반별(kv.Key).ContainsKey(ss.Key) Then 먼저자리 = 먼저.반별(kv.Key)(ss.Key)
                            Dim 표준 As Integer = 0
                            Try : 표준 = JeondamHoursCalc.교과표준시수(과목, kv.Key) : Catch : End Try
                            ' A lookup that failed or returned 0 leaves 표준 at 0. Any shared seat
                            ' then counts as an overlap. With a standard of 4, holdings of 2 and 2
                            ' are allowed together, but 3 and 2 are not.
                            If 표준 > 0 AndAlso 합 + 먼저자리 <= 표준 Then Continue For   ' 둘이 한 반 표준 이내면 겹침 아님
                            Dim 뒤 As 작년교사 = 늦은쪽(먼저, t)
                            Dim 앞 = If(뒤 Is 먼저, t, 먼저)
                            ' A teacher who has already been dropped is not dropped again, so the
                            ' reason and the name are recorded once. The seat then passes to the
                            ' later saver, even if the later saver also lost a seat elsewhere.
                            If 앞.추천 Then
                                앞.추천 = False
                                앞.뺀까닭 = String.Format("{0}-{1}반 {2}을(를) 두 사람이 겹쳐 맡았습니다", kv.Key, ss.Key, 과목) &
                                         String.Format("(합 {0}시간 · 표준 {1}시간)", 합 + 먼저자리, 표준)
                                겹친사람들.Add(앞.이름)
                            End If
                            자리들(자리) = 뒤
                        End If
                    Next
                Next
            Next
        Next
        If 겹친사람들.Count > 0 Then R.말.Add(String.Format("같은 자리가 겹쳐 {0}명을 뺐습니다(나중에 저장한 쪽을 남겼습니다).", 겹친사람들.Distinct().Count()))

        ' 4단계 — 사람 수를 올해 명부에 맞춘다
        If R.올해인원 > 0 Then
            Dim 남은것 = R.교사들.Where(Function(x) x.추천).ToList()
            If 남은것.Count > R.올해인원 Then
                ' 많으면 명부 수까지 — 시수가 20시간에서 먼 쪽부터 뺀다
                Dim 정렬 = 남은것.OrderBy(Function(x) Math.Abs(x.시수합 - 20)).ThenByDescending(Function(x) x.시수합).ToList()
                For i As Integer = R.올해인원 To 정렬.Count - 1
                    정렬(i).추천 = False : 정렬(i).뺀까닭 = "올해 명부보다 많아 뺐습니다(시수가 목표에서 먼 쪽)"
                Next
                R.말.Add(String.Format("작년 {0}명 · 올해 명부 {1}명 — ", 남은것.Count, R.올해인원) &
                         String.Format("제대로 짜인 {0}명을 골라 두었습니다.", R.올해인원))
            ElseIf 남은것.Count < R.올해인원 Then
                R.말.Add(String.Format("작년 {0}명 · 올해 명부 {1}명 — ", 남은것.Count, R.올해인원) &
                         String.Format("{0}명은 새로 짜셔야 합니다.", R.올해인원 - 남은것.Count))
            End If
        End If
    End Sub

    ''' <summary>과목이 같은가. 이름으로 비교하되, 이름이 달라도 과목 코드가 같으면 같다.</summary>
    Private Function 같은과목(a As String, b As String) As Boolean
        If String.Equals(If(a, "").Trim(), If(b, "").Trim(), StringComparison.OrdinalIgnoreCase) Then Return True
        Try
            ' Any exception from the catalog lookup is treated as a different subject.
            Return (SubjectCatalog.NameToCode(If(a, "").Trim()) = SubjectCatalog.NameToCode(If(b, "").Trim()))
        Catch
            Return False
        End Try
    End Function

    ''' <summary>작년의 학년별 반 수와 올해 학급 수를 비교해, 달라진 학년을
    ''' 사람에게 보이는 말로. 예: '3학년 — 작년 6반까지 있었는데 올해는 5반입니다'.
    ''' 작년은 시수가 있는 반 가운데 가장 큰 반 번호. 같으면 빈 목록이 돌아온다.</summary>
    Public Function 반수달라진곳(R As 읽기결과, 올해학급수 As Dictionary(Of Integer, Integer)) As List(Of String)
        Dim 말 As New List(Of String)
        If R Is Nothing OrElse 올해학급수 Is Nothing Then Return 말

        ' 1) 작년 학년별 최대 반번호 — 모든 선생님의 시수에서 모은다
        Dim 작년최대 As New Dictionary(Of Integer, Integer)
        For Each t In R.교사들
            For Each kv In t.반별
                For Each ss In kv.Value
                    If ss.Value <= 0 Then Continue For
                    ' The maximum is taken over every teacher read, whether or not they were
                    ' recommended. Only classes with positive hours count.
                    If Not 작년최대.ContainsKey(kv.Key) OrElse 작년최대(kv.Key) < ss.Key Then
                        작년최대(kv.Key) = ss.Key
                    End If
                Next
            Next
        Next

        ' 2) 같은 학년끼리 비교. 작년이 더 많으면 올해 반보다 많은 반을 못 담는다.
        For Each kv In 작년최대
            Dim 올해 = If(올해학급수.ContainsKey(kv.Key), 올해학급수(kv.Key), 0)
            ' A grade missing from this year's counts, or with 0 classes, is not compared.
            If 올해 <= 0 Then Continue For
            If kv.Value > 올해 Then
                말.Add(String.Format("{0}학년 — 작년 {1}반까지 있었는데 올해는 {2}반입니다(넘는 반은 못 담습니다)",
                                     kv.Key, kv.Value, 올해))
            ElseIf kv.Value < 올해 Then
                말.Add(String.Format("{0}학년 — 올해가 {1}반인데 작년 자료는 {2}반까지입니다(남는 반은 빕니다)",
                                     kv.Key, 올해, kv.Value))
            End If
        Next
        Return 말
    End Function

    ''' <summary>추천을 올해 명부에 맞춘다. 같은 이름, 같은 과목, 빈 자리 차례로 짝을 붙인다.
    ''' R은 추천고르기로 먼저 정리돼 있어야 한다.
    ''' 같은 과목은 올해 담당자의 과목(올해과목)에서 읽는다.
    ''' </summary>
    Public Function 올해로맞추기(R As 읽기결과, 올해명부 As List(Of String),
                         Optional 올해과목 As Dictionary(Of String, List(Of String)) = Nothing) As 맞춤결과
        Dim 결과 As New 맞춤결과
        If R Is Nothing OrElse 올해명부 Is Nothing Then Return 결과
        ' Work on a copy, so the caller's list is never changed. Blank names are removed, but
        ' duplicate names stay as separate candidates.
        Dim 후보 As New List(Of String)(올해명부.Where(Function(x) Not String.IsNullOrWhiteSpace(x)))

        ' 1) 같은 이름
        For Each t In R.추천된것()
            ' The first match is removed from the pool, so no one this year is paired twice.
            Dim 같은 = 후보.FirstOrDefault(Function(x) String.Equals((x).Trim(), (t.이름).Trim(), StringComparison.OrdinalIgnoreCase))
            If 같은 IsNot Nothing Then
                결과.짝들.Add(New 짝 With {.작년 = t, .올해이름 = 같은, .붙인길 = "작년에 이어 그대로"})
                후보.Remove(같은)
            End If
        Next

        ' 2) 같은 과목을 맡는 분. 과목은 올해 담당자의 과목 입력란에서 읽는다.
        If 올해과목 IsNot Nothing AndAlso 올해과목.Count > 0 Then
            For Each t In R.추천된것()
                If 결과.짝들.Any(Function(p) p.작년 Is t) Then Continue For
                Dim 같은분 As String = Nothing
                ' The first candidate in list order whose subjects overlap wins. The order of 올해명부
                ' therefore decides between equal matches.
                For Each e In 후보
                    If Not 올해과목.ContainsKey(e) Then Continue For
                    Dim 과목들 = 올해과목(e)
                    If 과목들.Any(Function(s) t.과목들.Any(Function(x) 같은과목(x, s))) Then
                        같은분 = e : Exit For
                    End If
                Next
                If 같은분 IsNot Nothing Then
                    결과.짝들.Add(New 짝 With {.작년 = t, .올해이름 = 같은분, .붙인길 = "같은 과목을 맡으실 분께"})
                    후보.Remove(같은분)
                End If
            Next
        End If

        ' 3) 빈 자리에 차례대로
        For Each t In R.추천된것()
            If 결과.짝들.Any(Function(p) p.작년 Is t) Then Continue For
            If 후보.Count = 0 Then
                결과.못담음.Add(t)
            Else
                ' Candidates are taken from the front, which keeps the order of 올해명부.
                Dim 뒤 = 후보(0) : 후보.RemoveAt(0)
                결과.짝들.Add(New 짝 With {.작년 = t, .올해이름 = 뒤, .붙인길 = "빈 자리에 차례대로"})
            End If
        Next
        ' Whoever is left received no pairing at any of the three steps.
        결과.빈손.AddRange(후보)

        Dim 그대로 = 결과.짝들.Where(Function(p) p.붙인길 = "작년에 이어 그대로").Count()
        If 그대로 > 0 Then 결과.말.Add(String.Format("작년 그대로 이어받는 분 {0}명.", 그대로))
        If 결과.못담음.Count > 0 Then 결과.말.Add(String.Format("🔴올해 선생님이 모자라 {0}건은 담지 못했습니다 — ", 결과.못담음.Count) &
                                                String.Join(", ", 결과.못담음.Select(Function(x) x.과목글() & " " & x.학년글())))
        If 결과.빈손.Count > 0 Then 결과.말.Add(String.Format("{0}분({1})은 작년 배정이 없어 새로 짜셔야 합니다.", 결과.빈손.Count,
                                                           String.Join(", ", 결과.빈손)))
        Return 결과
    End Function

    ' 슬롯(D) → 번호(4). 알파벳 순서 = 번호 순서.
    Private Function 슬롯번호(슬롯 As String, 차례 As Integer) As Integer
        Dim s = If(슬롯, "").Trim()
        If s.Length >= 1 Then
            Dim c As Char = Char.ToUpper(s(0))
            ' Only letters A to T count, so "D" becomes 4 and "t" becomes 20. Anything else falls
            ' back to the roster row number. The result must match tuk_teacher2's num, because
            ' that is the key for 보강들.
            If c >= "A"c AndAlso c <= "T"c Then Return Asc(c) - Asc("A"c) + 1
        End If
        Return 차례
    End Function

    ' 두 사본 중 나중에 저장한 쪽
    Private Function 늦은쪽(a As 작년교사, b As 작년교사) As 작년교사
        Dim ta As Date, tb As Date
        Dim pa = Date.TryParse(If(a.저장시각, "").Trim(), ta)
        Dim pb = Date.TryParse(If(b.저장시각, "").Trim(), tb)
        ' A parsable save time that is later wins. A parsable time beats one that cannot be
        ' parsed.
        If pa AndAlso pb AndAlso ta <> tb Then Return If(ta > tb, a, b)
        If pa AndAlso Not pb Then Return a
        If pb AndAlso Not pa Then Return b
        ' 저장시각으로 가를 수 없으면 시수가 20에 더 가까운 쪽을 남긴다
        Dim da = Math.Abs(a.시수합 - 20)
        Dim db = Math.Abs(b.시수합 - 20)
        ' On a tie in distance from 20, a wins. The caller passes the earlier seat holder as a.
        Return If(da <= db, a, b)
    End Function

    ' sisu — 칸마다 ChrW(2)로 나뉜 시수:
    ' 학년 1~6마다 15칸(1~15반), 0 이하이거나 숫자가 아닌 칸은 건너뛴다.
    Private Function 시수풀기(sisu As String) As Dictionary(Of Integer, Dictionary(Of Integer, Integer))
        Dim r As New Dictionary(Of Integer, Dictionary(Of Integer, Integer))
        Dim parts = (If(sisu, "")).Split(ChrW(2))
        For i As Integer = 0 To parts.Length - 1
            Dim v As Integer = 0
            If Not Integer.TryParse(If(parts(i), "").Trim(), v) OrElse v <= 0 Then Continue For
            ' Each sisu cell maps to a grade and class by position, 15 cells per grade. For
            ' example, index 17 gives grade 17\15+1 = 2 and class 17 Mod 15+1 = 3. Index 90 and
            ' above would give grade 7 or more, so those cells are dropped.
            Dim g = i \ 15 + 1
            Dim p = i Mod 15 + 1
            If g < 1 OrElse g > 6 Then Continue For
            If Not r.ContainsKey(g) Then r(g) = New Dictionary(Of Integer, Integer)
            r(g)(p) = v
        Next
        Return r
    End Function

    ''' <summary>작년 한 학기 시간표(tuk_plan)에서 작년 전담 선생님의 수업 칸을 세어
    ''' 학년·반별 시수와 과목을 채운다. 칸이 하나도 없으면 그대로 둔다.
    ''' 읽기전용 — 원본 자료는 손대지 않는다.</summary>
    Private Sub 시간표에서세기(sido As String, school As String, 연도 As String, 학기 As String, t As 작년교사)
        Try
            If t Is Nothing OrElse String.IsNullOrWhiteSpace(t.슬롯) Then Return
            Dim plan = EduApiClient.TukPlanLoad(sido, school, 연도, 학기, t.슬롯)
            If plan Is Nothing OrElse plan.Count = 0 Then Return
            Dim 반별 As New Dictionary(Of Integer, Dictionary(Of Integer, Integer))
            For Each d In plan
                Dim gr As Integer = 0, cl As Integer = 0
                ' 학년·반은 글자에 든 첫 숫자 덩어리로 읽는다.
                Integer.TryParse(숫자만(If(d.ContainsKey("grade"), d("grade"), "")), gr)
                Integer.TryParse(숫자만(If(d.ContainsKey("cls"), d("cls"), "")), cl)
                ' Only grades 1 to 6 and class numbers of 1 or more are counted. Each valid row
                ' adds one period to its class.
                If gr < 1 OrElse gr > 6 OrElse cl < 1 Then Continue For
                ' (학년, 숫자 반)을 하나의 반으로 보고 칸 수를 센다.
                If Not 반별.ContainsKey(gr) Then 반별(gr) = New Dictionary(Of Integer, Integer)
                반별(gr)(cl) = If(반별(gr).ContainsKey(cl), 반별(gr)(cl) + 1, 1)
                Dim 과목 As String = If(d.ContainsKey("subject"), If(d("subject"), ""), "").Trim()
                If 과목 <> "" AndAlso Not t.과목들.Contains(과목) Then t.과목들.Add(과목)
            Next
            ' When no row was valid, the teacher's existing hours stay as they are. Subjects from
            ' the rows may still have been added.
            If 반별.Count = 0 Then Return
            t.반별 = 반별
            t.시수합 = 반별.Values.SelectMany(Function(v) v.Values).Where(Function(v) v > 0).Sum()
        Catch
            Return
        End Try
    End Sub

    Private Function 숫자만(s As String) As String
        Dim sb As New System.Text.StringBuilder()
        For Each ch In (If(s, ""))
            If Char.IsDigit(ch) Then
                sb.Append(ch)
            Else
                ' Only the first run of digits is kept. "3학년" gives "3", "1-2" gives "1", and text
                ' with no digits gives "", which parses as 0.
                If sb.Length > 0 Then Exit For   ' 첫 숫자 덩어리만
            End If
        Next
        Return sb.ToString()
    End Function

    ''' <summary>진찰 탭에 찍을 풀이 글.</summary>
    Public Function 요약글(R As 읽기결과) As String
        Dim sb As New Text.StringBuilder()
        sb.AppendLine("── 작년 전담 배정 ── " & Date.Now.ToString("yyyy-MM-dd HH:mm:ss"))
        If R Is Nothing Then sb.AppendLine("결과 없음") : Return sb.ToString()
        sb.AppendLine(String.Format("연도 {0} · 학기 {1} · 올해 명부 {2}명", R.연도, R.학기, R.올해인원))
        If Not R.성공 Then sb.AppendLine("읽지 못했습니다: " & R.오류) : Return sb.ToString()
        sb.AppendLine(String.Format("작년에 담긴 전담 {0}명 · 추천 {1}명", R.교사들.Count, R.추천된것().Count))
        sb.AppendLine()
        sb.AppendLine("체크  이름        과목            담당학년     시수   저장시각          까닭")
        For Each t In R.교사들
            ' PadRight only widens and never cuts, so long names or subjects push the later
            ' columns out of line.
            sb.AppendLine(String.Format("{0}  {1}  {2}  {3}  {4,4}시간  {5}  {6}",
                                        If(t.추천, " ☑ ", " ☐ "),
                                        t.이름.PadRight(10),
                                        t.과목글().PadRight(14),
                                        t.학년글().PadRight(10),
                                        t.시수합,
                                        If(t.저장시각, "").PadRight(16),
                                        t.뺀까닭))
        Next
        If R.말.Count > 0 Then
            sb.AppendLine()
            For Each m In R.말 : sb.AppendLine("· " & m) : Next
        End If
        Return sb.ToString()
    End Function

End Module

End Namespace
