' Builds the catalogue of official school documents, keeps the document list box in step with the
' chosen page, and lets other code open the output window on a given document. 공식목록채우기 and 시간표갈래
' append entries in display order, and some entries depend on the 전담이냐 flag. 문서찾기 rebuilds that
' catalogue on every call to answer the shared lookups 문서이름 and 문서양식목록. 문서로열기 puts the _예약 fields
' on an open OutputHubForm, or on a new one if none is open. On an open window it then selects the
' document, then the form, then the combo conditions, in that order. The page choice and the
' per-group selections are stored under HKCU at 옵션키. isLoading and _고르기옮기는중 stop selection events
' from running while the list is refilled or a header row is skipped.
Imports DevExpress.WindowsMailClient.Win.Utils
Imports Microsoft.Win32

Namespace Forms

    Partial Public Class OutputHubForm
        Inherits EduXtraForm

#Region "목록"

        ''' <summary>
        ''' Appends the official catalogue to 목록 in the order it is shown. When a 양식목록 is given,
        ''' each tuple is (form code, display text), and the position of a tuple is the index that
        ''' 양식골라두기 later selects in cboForm. The 양식별옵션 keys repeat those same Item1 codes. Only the
        ''' 진도표 pair and the 시간표 group change with 전담이냐. Every other entry is appended the same way
        ''' in both cases.
        ''' </summary>
        Private Shared Sub 공식목록채우기(ByVal 목록 As List(Of 문서), ByVal 전담이냐 As Boolean)
            ' ── 학사일정 ──
            목록.Add(머리("주요학사일정"))
            목록.Add(New 문서() With {.Code = "haksadoc", .학년필요 = False,
                                      .반필요 = False, .학기필요 = False, .Name = "학사일정 문서", .과목필요 = False, .아이콘 = "📅",
                                      .한줄 = "주요행사·일람표·요약·수업일수·달력형 5종",
                                      .양식목록 = New Tuple(Of String, String)() {
                                          Tuple.Create("std", "학사일정 및 주요행사 (표준)"),
                                          Tuple.Create("ilram", "연간 학사일정 일람표"),
                                          Tuple.Create("sum", "주요 학사일정 요약"),
                                          Tuple.Create("stat", "수업일수 통계"),
                                          Tuple.Create("cal", "달력형 학사일정")},
                                      .옵션갈래 = "학사지면", .안내 = "학사일정 공식 문서 5종입니다."})

            ' ── 행사 ──
            목록.Add(머리("행사"))
            목록.Add(New 문서() With {.Code = "hangsaschool", .학년필요 = False,
                                      .반필요 = False, .학기필요 = False, .Name = "학교행사", .과목필요 = False, .아이콘 = "🏫",
                                      .한줄 = "전교 행사 — 공식 양식 3종",
                                      .양식목록 = New Tuple(Of String, String)() {
                                          Tuple.Create("2", "시간배당표"),
                                          Tuple.Create("1", "시수배정표 (교시·창체)"),
                                          Tuple.Create("3", "창체·특색·기타활동")},
                                      .옵션갈래 = "행사양식", .안내 = "학교행사 공식 한글 양식 3종입니다."})
            목록.Add(New 문서() With {.Code = "hangsagrade",
                                      .반필요 = False, .Name = "학년행사", .과목필요 = False, .아이콘 = "🎈",
                                      .한줄 = "우리 학년 행사 — 공식 양식 3종",
                                      .양식목록 = New Tuple(Of String, String)() {
                                          Tuple.Create("1", "시간배당표"),
                                          Tuple.Create("2", "시수배정표 (교시·창체)"),
                                          Tuple.Create("3", "창체·특색·기타활동")},
                                      .옵션갈래 = "행사양식", .안내 = "학년행사 공식 한글 양식 3종입니다."})
            목록.Add(New 문서() With {.Code = "bigyo", .학년필요 = True,
                                      .반필요 = False, .학기필요 = False, .Name = "비교과 행사", .과목필요 = False, .아이콘 = "🩺",
                                      .한줄 = "보건·상담·사서 등 비교과 수업",
                                      .양식목록 = Nothing, .옵션갈래 = "지면", .안내 = "비교과(보건·상담·사서) 선생님이 넣은 행사입니다."})

            ' ── 시간표 (전담 →전용, 일반: 기본시간표 + 연간시간표 두 묶음) ──
            목록.Add(머리(If(전담이냐, "시간표", "기본시간표")))
            시간표갈래(목록, 전담이냐)

            ' ── 특별실 배정표 ──
            목록.Add(New 문서() With {.Code = "specialroom", .학년필요 = False,
                                      .반필요 = False, .Name = "특별실 배정표", .과목필요 = False, .아이콘 = "🏫",
                                      .한줄 = "교시 × 특별실 — 전담·직접 배정 모두",
                                      .양식목록 = New Tuple(Of String, String)() {
                                          Tuple.Create("detail", "자세히 (과목·교사까지)"),
                                          Tuple.Create("simple", "간단히 (학년-반만)")},
                                      .양식별옵션 = New Dictionary(Of String, String) From {
                                          {"detail", "지면"},
                                          {"simple", "지면"}},
                                      .옵션갈래 = "지면", .안내 = "학교 전체 특별실 배정표입니다."})

            ' ── 학급 시정표 (급식·하교 시각) ──
            목록.Add(New 문서() With {.Code = "sijeong", .학년필요 = False,
                                      .반필요 = False, .Name = "학급 시정표", .과목필요 = False, .아이콘 = "🕒",
                                      .한줄 = "교시·급식·하교 시각 — 학년별/학급별",
                                      .양식목록 = New Tuple(Of String, String)() {
                                          Tuple.Create("grade", "학년별 (세로 한 장)"),
                                          Tuple.Create("class", "학급별 (가로 한 장)")},
                                      .양식별옵션 = New Dictionary(Of String, String) From {
                                          {"grade", "지면"},
                                          {"class", "지면"}},
                                      .옵션갈래 = "지면", .안내 = "교시·급식·하교 시각을 담은 학급 시정표입니다."})

            ' ── 진도표 ──
            목록.Add(머리("진도표"))
            ' Exactly one subject-bound 진도 entry is added: jd_jeondam when 전담이냐 is true, jd_gwamok
            ' otherwise. Both set 과목필요 True. jd_all is appended after the branch in either case,
            ' so the 진도표 header always has two documents under it.
            If 전담이냐 Then
                목록.Add(New 문서() With {.Code = "jd_jeondam", .Name = "전담 진도표", .과목필요 = True,
                                          .아이콘 = "📘", .한줄 = "내가 맡은 반·과목의 연간 지도 계획",
                                          .옵션갈래 = "진도", .안내 = "전담 선생님의 진도표입니다."})
            Else
                목록.Add(New 문서() With {.Code = "jd_gwamok", .Name = "진도표 (과목별)", .과목필요 = True,
                                          .아이콘 = "📘", .한줄 = "한 과목의 연간 지도 계획",
                                          .옵션갈래 = "진도", .안내 = "고른 과목의 진도표입니다."})
            End If
            목록.Add(New 문서() With {.Code = "jd_all", .Name = "전과목 진도표", .과목필요 = False,
                                     .아이콘 = "📚", .한줄 = "연간 교육과정 운영계획(진도표)",
                                     .옵션갈래 = "진도", .안내 = "그 학년 과목을 열로 늘어놓은 공식 양식입니다."})

            ' ── 관련영역 ──
            목록.Add(머리("관련영역 · 범교과"))
            목록.Add(New 문서() With {.Code = "kandoc",
                                      .반필요 = False, .Name = "관련영역 문서", .과목필요 = False, .아이콘 = "🧩",
                                      .한줄 = "시수 현황·연간계획·영역별 3종",
                                      .양식목록 = New Tuple(Of String, String)() {
                                          Tuple.Create("sisu", "관련영역 시수 현황"),
                                          Tuple.Create("yeongan", "관련지도 영역 연간계획"),
                                          Tuple.Create("byarea", "영역별 연간계획")},
                                      .양식별옵션 = New Dictionary(Of String, String) From {
                                          {"yeongan", "없음"},
                                          {"byarea", "없음"},
                                          {"sisu", "없음"}},
                                      .옵션갈래 = "없음", .안내 = "관련영역·범교과 문서 3종입니다."})

            ' ── 시수표 (양식 5종) ──
            목록.Add(머리("시수표"))
            목록.Add(New 문서() With {.Code = "sisupyo",
                            .Name = "시수표", .과목필요 = False, .아이콘 = "📊",
                            .한줄 = "학기별 시수 집계 — 양식 5종",
                            .양식목록 = New Tuple(Of String, String)() {
                                Tuple.Create("1", "기본"),
                                Tuple.Create("2", "순수행사일 포함"),
                                Tuple.Create("4", "순수행사일 · 증감통계"),
                                Tuple.Create("5", "순수행사일 · 시간 · 증감통계"),
                                Tuple.Create("6", "통합교과시수 포함")},
                            .옵션갈래 = "양식", .안내 = "그 학급의 시수표입니다."})

            ' ── 시간배당 ──
            목록.Add(머리("시간배당"))
            목록.Add(New 문서() With {.Code = "sisudoc",
                                      .반필요 = False, .Name = "시간배당 문서", .과목필요 = True, .아이콘 = "⚖️",
                                      .한줄 = "운영 계획·총괄표·재구성·창체·학자·진로 6종",
                                      .양식목록 = New Tuple(Of String, String)() {
                                          Tuple.Create("timeplan", "교육과정 시간 운영 계획"),
                                          Tuple.Create("allgradetime", "전 학년 시간배당 총괄표"),
                                          Tuple.Create("jeungbae", "교육과정재구성(증배/감축)"),
                                          Tuple.Create("changcheplan", "창의적 체험활동 운영 계획"),
                                          Tuple.Create("hakjaplan", "학교자율시간 운영 계획"),
                                          Tuple.Create("jinroplan", "진로연계교육 편성표"),
                                          Tuple.Create("sisualloc", "연간 교육과정 시간 배당"),
                                          Tuple.Create("sisuallocgun", "연간 시간 배당 (학년군)"),
                                          Tuple.Create("sisuallochakki", "연간 시간 배당 (학기)")},
                                      .옵션갈래 = "지면", .안내 = "시수 편성·운영 공식 문서입니다."})
        End Sub

        ''' <summary>[시간표] 머리 — 갈래 '기본시간표(timebasic)' + 갈래 '연간시간표(timeyear)' / 전담은 timedoc + timedocy.</summary>
        Private Shared Sub 시간표갈래(ByVal 목록 As List(Of 문서), ByVal 전담이냐 As Boolean)
            ' A 전담 caller gets timedoc with one form ("basic") followed by timedocy. Any other
            ' caller gets timebasic and timeyear, plus a timedoc whose three forms merge basic,
            ' year and sisu. So the code "timedoc" exists in both catalogues, but its form list
            ' and its position differ. Both branches put a "연간시간표" header before the yearly entry.
            If 전담이냐 Then
                목록.Add(New 문서() With {.Code = "timedoc", .Name = "전담 기본시간표",
                                          .과목필요 = False, .교사필요 = True, .아이콘 = "🗓️",
                                          .한줄 = "주간 — 내가 맡은 반·과목",
                                          .양식목록 = New Tuple(Of String, String)() {
                                              Tuple.Create("basic", "전담 기본시간표 (주간)")},
                                          .양식별옵션 = New Dictionary(Of String, String) From {
                                          {"basic", "시간표"}},
                                          .옵션갈래 = "시간표", .안내 = "전담 선생님의 주간 기본시간표입니다."})
                목록.Add(머리("연간시간표"))
                목록.Add(New 문서() With {.Code = "timedocy", .Name = "전담 연간시간표",
                                          .과목필요 = False, .교사필요 = True, .아이콘 = "📅",
                                          .한줄 = "주별 양식 · 시수표",
                                          .양식목록 = New Tuple(Of String, String)() {
                                              Tuple.Create("year", "전담 연간시간표 (주별)"),
                                              Tuple.Create("sisu", "시수표")},
                                          .양식별옵션 = New Dictionary(Of String, String) From {
                                          {"year", "연간"},
                                          {"sisu", "양식"}},
                                          .옵션갈래 = "연간", .안내 = "전담 선생님의 연간시간표입니다."})
            Else
                목록.Add(New 문서() With {.Code = "timebasic", .Name = "기본시간표",
                                          .과목필요 = False, .아이콘 = "🗓️",
                                          .한줄 = "주간 기본시간표 — 공식 양식·아이용",
                                          .양식목록 = New Tuple(Of String, String)() {
                                              Tuple.Create("basicdoc", "공식 양식"),
                                              Tuple.Create("basic", "아이용 꾸밈")},
                                          .양식별옵션 = New Dictionary(Of String, String) From {
                                          {"basicdoc", "지면"},
                                          {"basic", "시간표"}},
                                          .옵션갈래 = "지면", .안내 = "주간 기본시간표입니다."})
                목록.Add(머리("연간시간표"))
                목록.Add(New 문서() With {.Code = "timeyear", .Name = "연간시간표",
                                          .과목필요 = False, .아이콘 = "📅",
                                          .한줄 = "연간시간표·주별 양식·종합시수표 3종",
                                          .양식목록 = New Tuple(Of String, String)() {
                                              Tuple.Create("yeardoc", "연간시간표 (공식 양식)"),
                                              Tuple.Create("yearweek", "주별 양식"),
                                              Tuple.Create("yearsisu", "종합시수표")},
                                          .양식별옵션 = New Dictionary(Of String, String) From {
                                          {"yeardoc", "지면"},
                                          {"yearweek", "지면"},
                                          {"yearsisu", "지면"}},
                                          .옵션갈래 = "지면", .안내 = "연간시간표 계열 문서 3종입니다."})
                목록.Add(New 문서() With {.Code = "timedoc", .Name = "전담 시간표",
                                          .과목필요 = False, .교사필요 = True, .아이콘 = "🧑‍🏫",
                                          .한줄 = "전담 선생님별 — 기본·연간·시수표 3종",
                                          .양식목록 = New Tuple(Of String, String)() {
                                              Tuple.Create("basic", "전담 기본시간표 (주간)"),
                                              Tuple.Create("year", "전담 연간시간표 (주별)"),
                                              Tuple.Create("sisu", "시수표")},
                                          .양식별옵션 = New Dictionary(Of String, String) From {
                                          {"basic", "시간표"},
                                          {"year", "연간"},
                                          {"sisu", "양식"}},
                                          .옵션갈래 = "시간표", .안내 = "전담 선생님의 시간표입니다."})
            End If
        End Sub


        ''' <summary>
        ''' 이미 열려 있는 [출력] 창이 있으면 거기에 바로 들어가 — 출력 목록에서 그 문서를 고른다(필요하면 [학부모]로 돌린다).
        ''' 창을 새로 만들지 않으므로 탭이 둘로 쌓이지 않는다. 열린 창이 없으면 새 창을 연다.
        ''' </summary>
        Public Shared Sub 문서로열기(ByVal 부모 As Form, ByVal 문서코드 As String, Optional ByVal 양식 As String = "",
                                     Optional ByVal hak As Integer = 0, Optional ByVal ban As Integer = 0, Optional ByVal hakki As String = "",
                                     Optional ByVal 과목코드 As String = "")
            ' Any exception while walking Application.OpenForms is swallowed. The method then
            ' falls through and opens a new window.
            Try
                ' Only the first live OutputHubForm found is reused, because the loop returns
                ' after handling it. This keeps a single output window instead of stacking a
                ' second one.
                For Each f As Form In Application.OpenForms
                    Dim 창 As OutputHubForm = TryCast(f, OutputHubForm)
                    ' Skips forms of other types and OutputHubForm instances that are already
                    ' disposed.
                    If 창 Is Nothing OrElse 창.IsDisposed Then Continue For
                    창._예약문서 = If(문서코드, "") ' 정적 호출이라 예약을 해당 인스턴스에 직접 심는다.
                    창._예약양식 = If(양식, "")
                    창._예약학년 = hak
                    창._예약반 = ban
                    창._예약학기 = If(hakki, "")
                    창._예약과목 = If(과목코드, "")
                    ' Order matters here. 양식골라두기 reads 고른문서, so the document must be selected
                    ' first. 예약조건맞추기 runs last so it sets grade, class, term and subject after the
                    ' document change. A failure here is swallowed and the window is still brought
                    ' forward.
                    Try
                        창.문서골라두기(창._예약문서)
                        ' An empty form tag leaves cboForm as it was after the document was
                        ' selected.
                        If 창._예약양식 <> "" Then 창.양식골라두기(창._예약양식)
                        창.예약조건맞추기()
                    Catch
                    End Try
                    ' Restores a minimized window before it is brought to the front and activated.
                    ' Errors here are ignored so the method still returns without creating a
                    ' second window.
                    Try
                        If 창.WindowState = FormWindowState.Minimized Then 창.WindowState = FormWindowState.Normal
                        창.BringToFront()
                        창.Activate()
                    Catch
                    End Try
                    ' Returning here skips the new-window path below, even if selecting the
                    ' document failed.
                    Return
                Next
            Catch
            End Try
            ' No usable window was found, so a fresh one is created. The reservation fields are
            ' set before Show is called. Nothing is selected here; only the fields are stored.
            ' Null text arguments are stored as empty strings, the same as on the reuse path.
            Dim 새창 As New OutputHubForm()
            새창._예약문서 = If(문서코드, "")
            새창._예약양식 = If(양식, "")
            새창._예약학년 = hak
            새창._예약반 = ban
            새창._예약학기 = If(hakki, "")
            새창._예약과목 = If(과목코드, "")
            ' With a parent form, the new window is shown as owned by it. Otherwise it is shown as
            ' a top-level window.
            If 부모 Is Nothing Then 새창.Show() Else 새창.Show(부모)
        End Sub

        ''' <summary>열린 창에서 [학년]·[학기] 콤보를 해당 문서의 조건과 맞춘다(이전 기억과 무관하게 바로 잡는다).</summary>
        Private Sub 예약조건맞추기()
            ' hak and ban are 1-based, and 0 (the default) means leave that combo alone. For
            ' example, hak 3 selects index 2 if cboGrade has at least 3 items. Out-of-range values
            ' are ignored.
            Try
                If _예약학년 >= 1 AndAlso (_예약학년 - 1) < cboGrade.Properties.Items.Count Then cboGrade.SelectedIndex = _예약학년 - 1
                If _예약반 >= 1 AndAlso (_예약반 - 1) < cboBan.Properties.Items.Count Then cboBan.SelectedIndex = _예약반 - 1
                ' The term is matched by the exact ToString text of each item. The first match
                ' wins, and if nothing matches the current selection is kept.
                If _예약학기 <> "" Then
                    For i As Integer = 0 To cboHakki.Properties.Items.Count - 1
                        If cboHakki.Properties.Items(i).ToString() = _예약학기 Then cboHakki.SelectedIndex = i : Exit For
                    Next
                End If
                ' 과목 콤보는 학년에 따라 다시 채워지므로 지금 채워진 것에서 학기처럼 그 과목을 찾아 둔다.
                If _예약과목 <> "" Then
                    ' The subject argument is compared with the item text in the combo as it is
                    ' filled at this moment. So a subject missing from the current grade's list is
                    ' not selected.
                    For i As Integer = 0 To cboSubject.Properties.Items.Count - 1
                        If cboSubject.Properties.Items(i).ToString() = _예약과목 Then cboSubject.SelectedIndex = i : Exit For
                    Next
                End If
            Catch
            End Try
        End Sub

        ''' <summary>열린 창에서 양식(폼 Item1 태그)을 콤보의 해당 자리로 골라 둔다.</summary>
        Private Sub 양식골라두기(ByVal 태그 As String)
            ' Works only after a document is selected, because it reads 고른문서. With no document, or
            ' with a document that has no 양식목록, nothing happens.
            Try
                Dim f As OutputHubForm.문서 = Me.고른문서
                If f Is Nothing OrElse f.양식목록 Is Nothing Then Return
                For i As Integer = 0 To f.양식목록.Length - 1
                    ' Tags match case-insensitively. For example, "YEARWEEK" finds "yearweek" at
                    ' index 1 of timeyear, so cboForm index 1 is selected. The loop stops at the
                    ' first match.
                    If String.Equals(f.양식목록(i).Item1, 태그, StringComparison.OrdinalIgnoreCase) Then
                        ' Relies on cboForm listing the forms in the same order as 양식목록. If the
                        ' combo is shorter, the match is dropped without changing the selection.
                        If i < cboForm.Properties.Items.Count Then cboForm.SelectedIndex = i
                        Return
                    End If
                Next
            Catch
            End Try
        End Sub

        ''' <summary>해당 문서의 양식 목록 — (코드, 표시 이름) 순서대로. 없으면 빈 목록.</summary>
        Public Shared Function 문서양식목록(ByVal 문서코드 As String) As List(Of Tuple(Of String, String))
            ' An unknown code, a document without forms, or an error all give an empty list rather
            ' than Nothing.
            Dim 결과 As New List(Of Tuple(Of String, String))()
            Try
                Dim f As 문서 = 문서찾기(문서코드)
                If f Is Nothing OrElse f.양식목록 Is Nothing Then Return 결과
                ' ToList returns a new list, so callers can change it without touching the
                ' catalogue array.
                Return f.양식목록.ToList()
            Catch
                Return 결과
            End Try
        End Function

        ''' <summary>문서의 이름 — 못 찾으면 빈 문자열.</summary>
        Public Shared Function 문서이름(ByVal 문서코드 As String) As String
            ' Returns "" rather than Nothing for blank, unknown or failing codes, so callers can
            ' concatenate the result directly.
            Try
                Dim f As 문서 = 문서찾기(문서코드)
                Return If(f Is Nothing, "", f.Name)
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Rebuilds the whole official catalogue on every call from the current 전담신분인가() result, so
        ''' which codes exist depends on that flag. For example, "jd_jeondam" is found only when it
        ''' is true, and "timebasic" only when it is false. Only the 공식 catalogue is searched here.
        ''' </summary>
        Private Shared Function 문서찾기(ByVal 문서코드 As String) As 문서
            ' Null, empty or whitespace codes return Nothing without building the list.
            If String.IsNullOrWhiteSpace(문서코드) Then Return Nothing
            Dim 목록 As New List(Of 문서)()
            공식목록채우기(목록, 전담신분인가())
            For Each f As 문서 In 목록
                ' Header rows can never match a code. The comparison ignores case, and the first
                ' match in catalogue order is returned.
                If f.묶음머리 Then Continue For
                If String.Equals(f.Code, 문서코드, StringComparison.OrdinalIgnoreCase) Then Return f
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds a group row whose children are in 갈래문서. The group itself asks for no subject, and
        ''' its option group is "없음". Which child is used is settled later by 갈래하위.
        ''' </summary>
        Private Shared Function 갈래(ByVal code As String, ByVal name As String, ByVal icon As String,
                                     ByVal 한줄 As String, ByVal 문서들 As List(Of 문서)) As 문서
            Return New 문서() With {.Code = code, .Name = name, .아이콘 = icon, .한줄 = 한줄,
                                    .갈래문서 = 문서들, .옵션갈래 = "없음", .과목필요 = False}
        End Function

        ''' <summary>[공식] 페이지 ↔ [학부모] 페이지 누르면 — 목록을 그 페이지 문서로 다시 채우고 첫 문서를 고른다.</summary>
        Private Sub btnPage공식_Click(sender As Object, e As EventArgs) Handles btnPage공식.Click
            페이지바꾸기("공식")
        End Sub
        ''' <summary>
        ''' Both page buttons go through 페이지바꾸기, which does nothing when the page is already
        ''' current.
        ''' </summary>
        Private Sub btnPage학부모_Click(sender As Object, e As EventArgs) Handles btnPage학부모.Click
            페이지바꾸기("학부모")
        End Sub

        ''' <summary>
        ''' Saves the page to the registry before the list is rebuilt. If the write fails, the page
        ''' still changes in memory and the list is refilled.
        ''' </summary>
        Private Sub 페이지바꾸기(ByVal p As String)
            ' Clicking the active page again skips both the registry write and the list rebuild.
            If _페이지 = p Then Return
            _페이지 = p
            Try
                Using k = Registry.CurrentUser.CreateSubKey(옵션키)
                    k.SetValue("문서페이지", p)
                End Using
            Catch
            End Try
            목록다시채우기()
        End Sub

        ''' <summary>목록을 지금 페이지로 다시 채우고 첫 문서를 고른다.</summary>
        Private Sub 목록다시채우기()
            ' Saves the caller's isLoading and forces it to True, so that clearing and refilling
            ' lstDoc does not run lstDoc_SelectedIndexChanged on rows that are only half built.
            ' The saved value is restored afterwards.
            Dim 지금 As Boolean = isLoading
            isLoading = True
            목록.Clear()
            ' The list box is cleared before 목록만들기 runs, so no row keeps pointing at a 문서 from the
            ' previous page.
            lstDoc.Items.Clear()
            목록만들기()
            ' Only rows not flagged 묶음머리 go into lstDoc.
            For Each f As 문서 In 목록
                If f.묶음머리 Then Continue For
                lstDoc.Items.Add(f)
            Next
            ' The first row that can be selected is chosen. If the search gives a negative result,
            ' Math.Max falls back to index 0.
            lstDoc.SelectedIndex = Math.Max(0, 고를수있는줄(0, 1))
            isLoading = 지금
            페이지단추칠하기()
            ' Conditions are refreshed only when the method was not called during loading. This
            ' uses the restored value, not the forced True.
            If Not isLoading Then 조건갱신()
        End Sub

        ''' <summary>현재 페이지에 따라 단추 색과 목록 머리를 맞춘다.</summary>
        Private Sub 페이지단추칠하기()
            ' The active page button gets the dark background and white text, and the other button
            ' gets the muted pair. Any page value other than "공식" is drawn as the parent page.
            Try
                Dim 진한 As Color = Color.FromArgb(46, 79, 133)
                Dim 연한 As Color = Color.FromArgb(195, 214, 238)
                Dim 죽은 As Color = Color.FromArgb(24, 48, 86)
                Dim 공식이냐 As Boolean = (_페이지 = "공식")
                btnPage공식.BackColor = If(공식이냐, 진한, 죽은)
                btnPage공식.ForeColor = If(공식이냐, Color.White, 연한)
                btnPage학부모.BackColor = If(공식이냐, 죽은, 진한)
                btnPage학부모.ForeColor = If(공식이냐, 연한, Color.White)
                lblDocCap.Text = If(공식이냐, "학교 공식 문서   (하나만 고릅니다)", "학부모 안내 문서   (하나만 고릅니다)")
            Catch
            End Try
        End Sub

        ''' <summary>창을 다시 열 때 갈래마다 마지막 선택을 되살린다: 갈래→안의 문서.</summary>
        Private Sub 갈래고른것복원()
            ' If the options key is missing, nothing is restored and every group falls back to its
            ' first child.
            Try
                Using k = Registry.CurrentUser.OpenSubKey(옵션키)
                    If k Is Nothing Then Return
                    For Each f As 문서 In 목록
                        Dim g As 문서 = f
                        If g Is Nothing OrElse g.갈래문서 Is Nothing Then Continue For
                        ' The stored value is read from "갈래_" plus the group code. A missing or
                        ' non-string value becomes "", because TryCast gives Nothing and & ""
                        ' turns it into an empty string.
                        Dim 저장 As String = TryCast(k.GetValue("갈래_" & g.Code, ""), String) & ""
                        ' A saved child code is accepted only if that group still contains it.
                        ' Stale codes are skipped, so 갈래하위 falls back to the first child.
                        If 저장 <> "" AndAlso g.갈래문서.Any(Function(z) z.Code = 저장) Then _갈래고른것(g.Code) = 저장
                    Next
                End Using
            Catch
            End Try
        End Sub


        ''' <summary>저장해 둔 페이지. 기본 '학부모'.</summary>
        Private Shared Function 페이지복원() As String
            ' Any registry error or unexpected stored text falls through to the default.
            Try
                Using k = Registry.CurrentUser.OpenSubKey(옵션키)
                    If k IsNot Nothing Then
                        Dim 기억 As String = TryCast(k.GetValue("문서페이지", ""), String) & ""
                        ' Only the two known page names are accepted.
                        If 기억 = "공식" OrElse 기억 = "학부모" Then Return 기억
                    End If
                End Using
            Catch
            End Try
            ' Default when nothing valid is stored: the parent page.
            Return "학부모"
        End Function

        ''' <summary>목록에서 그 코드의 문서(또는 그 문서를 품은 갈래)를 고른다. 지금 페이지에 없으면 다른 페이지로 돌려 한 번 더 찾는다.</summary>
        Private Function 문서골라두기(ByVal code As String) As Boolean
            ' Two passes. The first searches the current page. If nothing is found, 페이지바꾸기
            ' switches to the other page, which also saves that page and refills lstDoc, and the
            ' second pass searches again. After two misses the method returns False and the list
            ' stays on the switched page.
            For 번 As Integer = 1 To 2
                ' Each row is matched on its own Code first, then on the codes of its group
                ' children.
                For i As Integer = 0 To lstDoc.Items.Count - 1
                    Dim f As 문서 = TryCast(lstDoc.Items(i), 문서)
                    If f Is Nothing Then Continue For
                    If f.Code = code Then
                        ' Setting SelectedIndex raises lstDoc_SelectedIndexChanged, which
                        ' refreshes conditions unless loading is in progress.
                        lstDoc.SelectedIndex = i
                        Return True
                    End If
                    If f.갈래문서 IsNot Nothing Then
                        For Each z As 문서 In f.갈래문서
                            If z.Code = code Then
                                ' The child's code is stored for its group before the row is
                                ' selected. That way 고른문서 resolves to this child and not to the
                                ' previously remembered one.
                                _갈래고른것(f.Code) = code
                                lstDoc.SelectedIndex = i
                                ' 조건갱신 is called directly here as well. Selecting the same group
                                ' row again may raise no change event, but the remembered child
                                ' has just changed. Errors are ignored so the match is still
                                ' reported.
                                Try
                                    조건갱신()
                                Catch
                                End Try
                                Return True
                            End If
                        Next
                    End If
                Next
                ' The second pass runs on the other page. "공식" switches to "학부모", and any other
                ' value switches to "공식".
                If 번 = 1 Then 페이지바꾸기(If(_페이지 = "공식", "학부모", "공식"))
            Next
            Return False
        End Function

        ''' <summary>목록에서 고른 줄 — 묶음 머리면 Nothing.</summary>
        Private ReadOnly Property 고른줄 As 문서
            Get
                ' A header row, or an item that is not a 문서, gives Nothing, so callers have one
                ' null check.
                Dim f As 문서 = TryCast(lstDoc.SelectedItem, 문서)
                If f IsNot Nothing AndAlso f.묶음머리 Then Return Nothing
                Return f
            End Get
        End Property

        ''' <summary>갈래 안에서 고른 문서. 기억이 없으면 첫 문서.</summary>
        Private Function 갈래하위(ByVal g As 문서) As 문서
            ' Returns Nothing for a plain document or an empty group, so only real groups resolve
            ' to a child.
            If g Is Nothing OrElse g.갈래문서 Is Nothing OrElse g.갈래문서.Count = 0 Then Return Nothing
            ' Uses the remembered child code, or "" when there is none. An empty code cannot equal
            ' a real child code, so the loop falls through.
            Dim 고른코드 As String = If(_갈래고른것.ContainsKey(g.Code), _갈래고른것(g.Code), "")
            For Each z As 문서 In g.갈래문서
                If z.Code = 고른코드 Then Return z
            Next
            ' Example: a group with children A and B and a remembered "B" returns B. With no
            ' memory, or a code no longer present, it returns A.
            Return g.갈래문서(0)
        End Function

        ''' <summary>지금 고른 문서 — 갈래면 그 안에서 고른 문서.</summary>
        Private ReadOnly Property 고른문서 As 문서
            Get
                ' A header row or no selection gives Nothing. A group with children resolves to
                ' its selected child, and any other row is returned as it is.
                Dim f As 문서 = 고른줄
                If f Is Nothing Then Return Nothing
                If f.갈래문서 IsNot Nothing AndAlso f.갈래문서.Count > 0 Then Return 갈래하위(f)
                Return f
            End Get
        End Property

        ''' <summary>
        ''' Both guards stop this handler while the list is rebuilt or while a header skip is in
        ''' progress.
        ''' </summary>
        Private Sub lstDoc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstDoc.SelectedIndexChanged
            If isLoading Then Return
            If _고르기옮기는중 Then Return
            Dim 줄 As Integer = lstDoc.SelectedIndex
            ' Header rows are moved forward to the next selectable row, and backward only if there
            ' is none below.
            If 머리줄인가(줄) Then
                ' 머리 줄은 고를 수 없으므로 아래(없으면 위) 문서로 옮긴다.
                Dim 옮길줄 As Integer = 고를수있는줄(줄 + 1, 1)
                If 옮길줄 < 0 Then 옮길줄 = 고를수있는줄(줄 - 1, -1)
                If 옮길줄 >= 0 Then
                    ' The flag makes the nested SelectedIndexChanged raised by the reassignment
                    ' return at the guard. So the row it moves to does not run 조건갱신 or the preview
                    ' from this handler.
                    _고르기옮기는중 = True
                    Try
                        lstDoc.SelectedIndex = 옮길줄
                    Finally
                        _고르기옮기는중 = False
                    End Try
                End If
            Else
                조건갱신()
                학부모용없음안내()
                미리보기예약()
            End If
        End Sub

        ''' <summary>[학부모] 페이지에서 학부모용 본문이 없는 문서를 고르면 한 번만 알려 준다.</summary>
        Private Sub 학부모용없음안내()
            ' Runs on every page other than 공식.
            Try
                If _페이지 = "공식" Then Return
                Dim f As 문서 = 고른문서
                ' Documents listed in 학부모용있는문서 have parent content, so no notice is shown for
                ' them.
                If f Is Nothing OrElse Array.IndexOf(학부모용있는문서, f.Code) >= 0 Then Return
                ' Only the last code that was shown a notice is remembered. Selecting A twice
                ' shows one message, but A, then B, then A shows it again for A.
                If _학부모용없음안내한코드 = f.Code Then Return
                _학부모용없음안내한코드 = f.Code
                EduMsg.Show(f.Name & "의 학부모용 안내문은 아직 없습니다." & vbCrLf & "[학교공식] 탭에서 출력해 주세요.", "학부모용", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Grade changes rebuild the subject list before the preview is scheduled, so the preview
        ''' uses subjects for the new grade. Nothing runs while loading.
        ''' </summary>
        Private Sub cboGrade_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboGrade.SelectedIndexChanged
            If isLoading Then Return
            과목목록갱신()
            미리보기예약()
        End Sub

#End Region
    End Class

End Namespace
