' Drives the condition fields and the document option panel of the output form. 조건갱신 runs when the
' chosen document changes: it enables or disables the grade, class, term and subject fields,
' refills the form and subject lists, and calls 옵션묶음갱신. 옵션묶음갱신 lays the visible condition fields
' out in two columns, then rebuilds the option panel's checkboxes, pills and buttons. That rebuild
' is skipped when a key made from the option kind, the chosen form, the row document and the
' parent-mode flag has not changed since the last one. Small readers turn combo selections into
' grade, class, term, form and subject values, with fallbacks for empty selections, and the 전담
' teacher names are gathered once into a shared cache.
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Modules.Output

Namespace Forms
Partial Public Class OutputHubForm
    Inherits EduXtraForm

    '전담교사 목록 캐시
    '진도옵션칸을 아래로 내릴 때 되새길 본디 자리

    '문서 고르기 줄을 올릴 때, 표가 없어지는 만큼 아래 칸을 올리려고 되새기는 곳


    Private Sub 조건갱신()
            ' With no chosen document the method leaves every field exactly as it was.
            Dim d = 고른문서()
            If d Is Nothing Then Exit Sub

            '학사는 학년을 가리지 않습니다
            Dim 학년칸On As Boolean = (d.Code <> "haksa")
            For Each c As Control In New Control() {lblGrade, cboGrade}
                c.Enabled = 학년칸On
            Next
            '반·학기 칸은 학년을 쓰는 문서에서만, 온 학교 묶음("kansisu", "hangsa")은 빼고 켭니다
            Dim 밭값시행 As Boolean =
                학년칸On AndAlso d.Code <> "kansisu" AndAlso d.Code <> "hangsa"
            For Each c As Control In New Control() {lblBan, cboBan, lblHakki, cboHakki}
                c.Enabled = 밭값시행
            Next

            ' A teacher document reuses the subject combo to pick a 전담 teacher, so only the label
            ' text changes.
            lblSubject.Text = If(d.교사필요, "전담 선생님", "과목")
            ' A document with a fixed subject keeps the combo off, because 고른과목코드 returns 과목고정
            ' before it ever reads the combo.
            Dim 과목칸On As Boolean = (d.과목필요 OrElse d.교사필요) AndAlso d.과목고정 = ""
            lblSubject.Enabled = 과목칸On
            cboSubject.Enabled = 과목칸On

            '전담교사 문서는 학년·반 칸을 막습니다
            If d.교사필요 Then
                ' This runs after both enabling loops so that it overrides them: a teacher
                ' document always ends with grade and class disabled.
                For Each c As Control In New Control() {lblGrade, cboGrade, lblBan, cboBan}
                    c.Enabled = False
                Next
            End If

            옵션묶음갱신(d)

            ' Here both form controls are hidden and only their Enabled state follows 양식칸On; the
            ' same rule (a form list exists and the code is not jindo or jindoall) decides 양식칸있음
            ' in 옵션묶음갱신.
            Dim 양식칸On As Boolean = (d.양식목록 IsNot Nothing) AndAlso
                                      d.Code <> "jindo" AndAlso d.Code <> "jindoall"
            lblForm.Visible = False : cboForm.Visible = False
            lblForm.Enabled = 양식칸On : cboForm.Enabled = 양식칸On
            ' The combo shows each form's Item2, and the first form is selected so that 고른양식
            ' returns its Item1.
            cboForm.Properties.Items.Clear()
            If d.양식목록 IsNot Nothing Then
                For Each 양식 In d.양식목록
                    cboForm.Properties.Items.Add(양식.Item2)
                Next
                cboForm.SelectedIndex = 0
            End If

            과목목록갱신()
            과목열갱신()

            '진도 올묶음은 A4 가로로
            If d.Code = "jindoall" AndAlso _용지 = "A4" Then 용지설정("A4W")

            lblHint.Text = d.안내
        End Sub

    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
            ' The isLoading guard stops the handler from scheduling a preview while the lists are
            ' being filled in code.
            If isLoading Then Exit Sub
            과목열갱신()
            미리보기예약()
        End Sub

    ''' <summary>
    ''' Class and term share one handler because a change to either only needs a new preview, not a
    ''' new subject column.
    ''' </summary>
    Private Sub cboBanHakki_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBan.SelectedIndexChanged, cboHakki.SelectedIndexChanged
            If isLoading Then Exit Sub
            미리보기예약()   '반·학기 바뀌면 새 내용으로
        End Sub

    '과목 칸 목록 — 전담교사 문서는 전담교사 이름, 과목 문서는 전과목 + 학년 과목
    Private Sub 과목목록갱신()
            Dim d = 고른문서()
            cboSubject.Properties.Items.Clear()
            If d Is Nothing Then Exit Sub
            ' If loading the teacher list throws, the error is swallowed and the combo may stay
            ' empty; a selection is made only when at least one name was added.
            If d.교사필요 Then
                Try
                    For Each t In 전담교사목록()
                        cboSubject.Properties.Items.Add(t)
                    Next
                Catch
                End Try
                If cboSubject.Properties.Items.Count > 0 Then cboSubject.SelectedIndex = 0
            ElseIf d.과목필요 Then
                ' 전과목표시 sits at index 0 and the grade's subjects follow from index 1, so 고른과목코드
                ' subtracts one from SelectedIndex to find the subject.
                cboSubject.Properties.Items.Add(전과목표시)
                For Each 과목 In TallallForm.SubjectListFor(고른학년())
                    cboSubject.Properties.Items.Add(과목(1))
                Next
                ' Index 1 selects the first grade subject rather than [전과목] when the grade has one.
                If cboSubject.Properties.Items.Count > 0 Then cboSubject.SelectedIndex = Math.Min(1, cboSubject.Properties.Items.Count - 1)
            End If
        End Sub

    '전담교사 목록 — 시간표 연간 묶음에 적힌 교사 이름을 모아 정렬해 캐시합니다
    Private Shared Function 전담교사목록() As List(Of String)
            ' The cache is Shared, so the names are loaded once for every instance of the form. A
            ' list that stopped partway through a failed load is still sorted and cached. Empty
            ' names and repeated names are skipped.
            If _전담교사캐시 Is Nothing Then
                Dim 선생님s As New List(Of String)
                Try
                    For Each 전담 In YearTimetableForm.Load전담연간Blob목록()
                        If 전담.Item1 <> "" AndAlso Not 선생님s.Contains(전담.Item1) Then 선생님s.Add(전담.Item1)
                    Next
                Catch
                End Try
                선생님s.Sort()
                _전담교사캐시 = 선생님s
            End If
            Return _전담교사캐시
        End Function

    Private Function 고른학년() As Integer
            ' An unselected combo (SelectedIndex -1) gives 0, which Math.Max raises to grade 1;
            ' index 2 gives grade 3.
            Return Math.Max(1, cboGrade.SelectedIndex + 1)
        End Function
    Private Function 고른반() As Integer
            Return Math.Max(1, cboBan.SelectedIndex + 1)
        End Function
    Private Function 고른학기() As String
            ' With nothing selected the term falls back to "1학기".
            Return If(cboHakki.SelectedItem Is Nothing, "1학기", cboHakki.SelectedItem.ToString())
        End Function
    Private Function 고른양식() As String
            Dim d = 고른문서()
            If d Is Nothing OrElse d.양식목록 Is Nothing Then Return ""
            Dim i As Integer = cboForm.SelectedIndex
            ' An out-of-range selection, including -1, falls back to the first form's hidden
            ' value.
            If i < 0 OrElse i >= d.양식목록.Length Then Return d.양식목록(0).Item1
            Return d.양식목록(i).Item1
        End Function
    Private Function 전과목고름() As Boolean
            Dim d = 고른문서()
            If d Is Nothing OrElse d.교사필요 OrElse Not d.과목필요 Then Return False
            ' This is true only for a subject document whose index-0 entry is the 전과목 marker;
            ' teacher documents and documents without subjects always give False.
            Return cboSubject.SelectedIndex = 0 AndAlso If(cboSubject.SelectedItem, "").ToString() = 전과목표시
        End Function
    Private Function 고른과목코드() As String
            Dim d = 고른문서()
            ' The code is chosen in order of precedence: the fixed subject first, then the teacher
            ' name for teacher documents, then the grade's subject list.
            If d IsNot Nothing AndAlso d.과목고정 <> "" Then Return d.과목고정
            If d IsNot Nothing AndAlso d.교사필요 Then Return If(cboSubject.SelectedItem Is Nothing, "", cboSubject.SelectedItem.ToString())
            Dim 차려진목록 = TallallForm.SubjectListFor(고른학년())
            Dim i = cboSubject.SelectedIndex - 1
            ' Example: SelectedIndex 2 gives i=1, which is the second subject's code. The 전과목
            ' entry (index 0) gives i=-1, which falls back to the first subject's code, or to "국"
            ' when the grade has no subjects.
            If i < 0 OrElse i >= 차려진목록.Length Then Return If(차려진목록.Length > 0, 차려진목록(0)(0), "국")
            Return 차려진목록(i)(0)
        End Function

    '문서 갈래의 조건옵션. Item1=칸 이름, Item2=옵션 숨은 값, Item3=기본 체크 상태
    '공식 인쇄본엔 진도의 학부모용·보호자칸을 빼고 씁니다
    Private Shared Function 문서옵션정의(갈래 As String, Optional 공식페이지 As Boolean = False) As List(Of Tuple(Of String, String, Boolean))
            ' A new list is built on every call; an unknown 갈래, including "없음", returns an empty
            ' list.
            Dim r As New List(Of Tuple(Of String, String, Boolean))
            Select Case 갈래
                Case "진도"
                    If Not 공식페이지 Then
                        r.Add(Tuple.Create("학부모용으로 뽑기 (가정 안내문)", "학부모용", False))
                        r.Add(Tuple.Create("보호자 확인란 (가정통신문)", "보호자칸", True))
                    End If
                Case "지면"
                    r.Add(Tuple.Create("여백 좁게 (콤팩트)", "여백좁게", True))
                    r.Add(Tuple.Create("한 장 맞춤 (글자 축소)", "한장맞춤", True))
                Case "학사지면"
                    r.Add(Tuple.Create("여백 좁게 (콤팩트)", "여백좁게", True))
                    r.Add(Tuple.Create("한 장 맞춤 (글자 축소)", "한장맞춤", True))
                    r.Add(Tuple.Create("학교행사(전체학년)로 만들기", "학교행사전체", False))
                Case "학사"
                    r.Add(Tuple.Create("쉬는 날(공휴일·재량휴업) 넣기", "쉬는날", True))
                    r.Add(Tuple.Create("학교 행사도 넣기 (길어집니다)", "행사", False))
                    r.Add(Tuple.Create("보호자 확인란 (가정통신문)", "보호자칸", True))
                Case "행사양식"
                    r.Add(Tuple.Create("적용과목 없는 행 빼기", "과목없는행제외", False))
                Case "행사"
                    r.Add(Tuple.Create("우리 학년 행사 함께 (학년행사)", "학년행사", True))
                    r.Add(Tuple.Create("대상 학년 표시", "대상", True))
                    r.Add(Tuple.Create("보호자 확인란 (가정통신문)", "보호자칸", True))
                Case "시간표"
                    r.Add(Tuple.Create("이름 쓰는 칸 넣기", "이름칸", True))
                    r.Add(Tuple.Create("담임 이름 넣기", "담임이름", True))
                Case "연간"
                    r.Add(Tuple.Create("색 그대로 (공휴일·행사·전담)", "색", True))
                    r.Add(Tuple.Create("비고 포함", "비고", True))
                    r.Add(Tuple.Create("주 소계 (그 주 시수)", "주소계", True))
                Case "월별"
                    r.Add(Tuple.Create("과목과 학습주제 함께", "주제함께", True))
                    r.Add(Tuple.Create("공휴일·행사 표시", "행사표시", True))
                    r.Add(Tuple.Create("색 그대로", "색", True))
                Case "주별"
                    r.Add(Tuple.Create("학습주제 함께", "주제함께", True))
                    r.Add(Tuple.Create("시수 합계", "시수합계", True))
                    r.Add(Tuple.Create("색 그대로", "색", True))
                Case "관련"
                    r.Add(Tuple.Create("성취기준", "성취", False))
                    r.Add(Tuple.Create("학습활동(활동내용)", "학습활동", False))
                    r.Add(Tuple.Create("대단원", "대단원", False))
                    r.Add(Tuple.Create("쪽수", "쪽수", False))
                    r.Add(Tuple.Create("비고", "비고", False))
            End Select
            Return r
        End Function

    '진도판 조건옵션 칸
    Private Function 진도옵션컨트롤() As Control()
        ' This array is both the set of controls shown for the progress document and the set of
        ' keys for the saved positions in 진도체크내리기.
        Return New Control() {lblFillCap, chk성취, chk평가, chk관련, chk비고, chk학습활동, chk쪽수, chk준비물, chk차시, chk증배,
                              lbl열생김1, lbl열생김2, lblShapeCap, chk병합, chk누계, chk빈줄}
    End Function

    '진도옵션칸을 아래로 내리거나 본디 자리로 돌이킴 — 본디 자리는 처음 한 번 되새겨 둡니다
    Private Sub 진도체크내리기(내릴까 As Boolean)
            Try
                ' The original Top of each control is recorded only on the first call. Later calls
                ' either add 진도체크내림 or restore that Top, so the shift never builds up over
                ' repeated calls.
                If _진도체크본디 Is Nothing Then
                    _진도체크본디 = New Dictionary(Of Control, Integer)
                    For Each c In 진도옵션컨트롤()
                        If c IsNot Nothing Then _진도체크본디(c) = c.Top
                    Next
                End If
                For Each c In 진도옵션컨트롤()
                    If c Is Nothing OrElse Not _진도체크본디.ContainsKey(c) Then Continue For
                    Dim 위치 As Integer = _진도체크본디(c) + If(내릴까, 진도체크내림, 0)
                    If c.Top <> 위치 Then c.Top = 위치
                Next
            Catch
            End Try
        End Sub


    '---- 조건칸(학년·반·학기·과목) 배치 ----
    '문서가 쓰는 칸만 두 줄씩 차례로 놓습니다
    Private Sub 조건칸갱신(d As 문서)
        Try
            ' With no document, grade, class and term are still shown but the subject field is
            ' not.
            Dim 학년 As Boolean = d Is Nothing OrElse d.학년필요
            Dim 반 As Boolean = d Is Nothing OrElse d.반필요
            Dim 학기 As Boolean = d Is Nothing OrElse d.학기필요
            Dim 과목 As Boolean = d IsNot Nothing AndAlso (d.과목필요 OrElse d.교사필요)
            lblSubject.Text = If(d IsNot Nothing AndAlso d.교사필요, "전담교사", "과목")

            Dim 줄 As New List(Of Tuple(Of Label, Control))
            If 학년 Then 줄.Add(Tuple.Create(Of Label, Control)(lblGrade, cboGrade))
            If 반 Then 줄.Add(Tuple.Create(Of Label, Control)(lblBan, cboBan))
            If 학기 Then 줄.Add(Tuple.Create(Of Label, Control)(lblHakki, cboHakki))
            If 과목 Then 줄.Add(Tuple.Create(Of Label, Control)(lblSubject, cboSubject))
        ' Every field is hidden first, so any field the document does not use disappears before
        ' the needed ones are placed.
        For Each c As Control In New Control() {lblGrade, cboGrade, lblBan, cboBan, lblHakki, cboHakki, lblSubject, cboSubject}
            c.Visible = False
        Next
            For i As Integer = 0 To 줄.Count - 1
                ' Even entries go in the left column (x 26) and odd entries in the right (x 196).
                ' Rows start at 52 and are 66 apart, and each combo sits 24 below its label.
                ' Example: with four fields the fourth lands at (196, 118).
                Dim x As Integer = If(i Mod 2 = 0, 26, 196)
                Dim 위 As Integer = 52 + (i \ 2) * 66
                줄(i).Item1.Location = New Point(x, 위)
                줄(i).Item2.Location = New Point(x, 위 + 24)
                줄(i).Item1.Visible = True
                줄(i).Item2.Visible = True
            Next
            lblCondCap.Visible = 줄.Count > 0
            ' The stored height is 14 plus 66 per row; three fields need ceil(1.5)=2 rows, so
            ' 14+2*66=146.
            Dim 줄수 As Integer = CInt(Math.Ceiling(줄.Count / 2.0))
            _조건칸높이 = If(줄.Count = 0, 0, 14 + 줄수 * 66)
        Catch
        End Try
    End Sub

    '---- 문서 옵션 묶음 갱신 ----
    '갈래마다 조건옵션 칸을 만듦. 체크는 되살려 유지합니다
    Private Sub 옵션묶음갱신(d As 문서)
        Try
        조건칸갱신(d)
        ' With no document the kind is "없음", for which 문서옵션정의 returns no options.
        Dim 갈래 As String = If(d Is Nothing, "없음", d.옵션갈래)
        '양식마다 다른 옵션 갈래
        If d IsNot Nothing AndAlso d.양식별옵션 IsNot Nothing Then
            Dim 양식 As String = 고른양식()
            ' A form listed in 양식별옵션 replaces the document's own option kind with that form's
            ' kind.
            If 양식 <> "" AndAlso d.양식별옵션.ContainsKey(양식) Then 갈래 = d.양식별옵션(양식)
        End If
        Dim 진도칸켜기 As Boolean = (갈래 = "진도")
        Dim 진도공식 As Boolean = (_페이지 = "공식")
        ' In parent mode the progress checkboxes stay hidden and the panel is built instead, the
        ' same way as for other kinds.
        Dim 학부모진도칸 As Boolean = (진도칸켜기 AndAlso Not 진도공식 AndAlso 학부모용켜짐())
        For Each c As Control In 진도옵션컨트롤()
            c.Visible = 진도칸켜기 AndAlso Not 학부모진도칸
        Next
        '공식 인쇄본의 진도는 진도 교사용 문서에서만 일부 칸을 보입니다
        If 진도공식 AndAlso 진도칸켜기 Then
            Dim 진도교사실 As Boolean = (d IsNot Nothing AndAlso
                (d.Code = "jd_gwamok" OrElse d.Code = "jd_hak" OrElse d.Code = "jindo" OrElse d.Code = "curri"))
            For Each c As Control In 진도옵션컨트롤()
                c.Visible = False
            Next
            If 진도교사실 Then
                For Each c In New Control() {lblFillCap, chk성취, chk평가, chk관련, chk비고, chk학습활동, chk쪽수, chk차시,
                                              lbl열생김1, lbl열생김2, lblShapeCap, chk병합}
                    c.Visible = True
                Next
            End If
        End If
        ' While the progress checkboxes are in use, only the 학부모용 toggle is kept. On the official
        ' page the definitions leave out 학부모용, so the list ends up empty.
        Dim 옵션목록 = 문서옵션정의(갈래, 진도공식)
        '진도칸이 보일 땐 학부모용 옵션만 남김
        If 진도칸켜기 AndAlso Not 학부모진도칸 Then
            옵션목록 = 옵션목록.Where(Function(t) t.Item2 = "학부모용").ToList()
        End If
        ' The AI draft button appears when either the document itself or its chosen form is
        ' "jeungbae".
        Dim 쓰기모르기 As Boolean = (d IsNot Nothing AndAlso (d.Code = "jeungbae" OrElse (d.양식목록 IsNot Nothing AndAlso 고른양식() = "jeungbae")))
            '고른 줄이 갈래 문서를 가질 때만 문서 고르기 칸을 만듦
            Dim 줄문서 As 문서 = 고른줄()
            ' The row document counts only when it has at least one 갈래문서.
            If 줄문서 Is Nothing OrElse 줄문서.갈래문서 Is Nothing OrElse 줄문서.갈래문서.Count <= 0 Then 줄문서 = Nothing
        Dim 양식칸있음 As Boolean = (d IsNot Nothing AndAlso d.양식목록 IsNot Nothing AndAlso
           d.Code <> "jindo" AndAlso d.Code <> "jindoall")
        Dim 있음 As Boolean = (옵션목록.Count > 0 OrElse 쓰기모르기 OrElse 줄문서 IsNot Nothing OrElse 양식칸있음)
        진도패널배치(진도칸켜기, 학부모진도칸, 양식칸있음)
        진도체크내리기(진도칸켜기 AndAlso Not 학부모진도칸 AndAlso 양식칸있음)
        lblDocOptCap.Visible = 있음 AndAlso (Not 진도칸켜기 OrElse 학부모진도칸)
        pnl문서옵션.Visible = 있음
        ' Nothing to show, so the panel is emptied and the cache key is reset.
        If Not 있음 Then 문서옵션비우기() : _문서옵션갈래 = Nothing : Exit Sub
        lblDocOptCap.Text = If(줄문서 IsNot Nothing, "문서 고르기",
            If(쓰기모르기, "AI 도움", If(양식칸있음 AndAlso 옵션목록.Count = 0, "양식 고르기", 옵션제목(갈래))))
            ' Example key: kind "시간표" with form "A" gives "시간표/A"; a row document adds "@row>doc".
            ' When the key and the parent flag both match the previous ones, the panel is left as
            ' it is, so the user's checks are kept.
            Dim 새갈래 As String = 갈래 & If(쓰기모르기, "+초안", "") & If(d IsNot Nothing AndAlso d.양식목록 IsNot Nothing, "/" & 고른양식(), "") & If(줄문서 IsNot Nothing, "@" & 줄문서.Code & ">" & If(d Is Nothing, "", d.Code), "")
            If _문서옵션갈래 = 새갈래 AndAlso _진도학부모 = 학부모진도칸 Then Exit Sub
            _문서옵션갈래 = 새갈래
            _진도학부모 = 학부모진도칸
        문서옵션비우기()
            If 줄문서 IsNot Nothing Then 문서알약만들기(줄문서, d)
        If d IsNot Nothing AndAlso d.양식목록 IsNot Nothing AndAlso
           d.Code <> "jindo" AndAlso d.Code <> "jindoall" Then 양식알약만들기(d)
        ' The design controls are built only when the panel is used in place of the progress
        ' checkboxes.
        If Not 진도칸켜기 OrElse 학부모진도칸 Then 디자인칸만들기(갈래)
            '다시 만들 때 고른 것(Checked)을 되살림
            Dim 전옵션 = 문서옵션복원(갈래, 문서옵션정의(갈래, 진도공식))
        ' Each option row is at least 240 wide, or the panel's client width less 14 if that is
        ' wider.
        Dim 가로 As Integer = Math.Max(240, pnl문서옵션.ClientSize.Width - 14)
        For Each t In 옵션목록
            Dim chk As New CheckBox()
            chk.Text = t.Item1
            chk.Tag = t.Item2
            chk.AutoSize = False
            chk.Size = New Size(가로, 26)
            chk.Font = New Font("맑은 고딕", 9.5F)
            chk.ForeColor = Color.FromArgb(44, 58, 73)
            chk.BackColor = Color.Transparent
            chk.Checked = 전옵션.Contains(t.Item2)
            ' Options whose label carries one of these markers are shown but greyed out and cannot
            ' be ticked.
            If t.Item1.Contains("(준비 중)") OrElse t.Item1.Contains("(지금 자료에 없음)") Then
                chk.Enabled = False
                chk.ForeColor = Color.FromArgb(150, 160, 172)
            End If
            AddHandler chk.CheckedChanged, AddressOf 문서옵션바뀜
            pnl문서옵션.Controls.Add(chk)
        Next
        '양식을 AI로 고치는 단추 — 문서 옵션칸 맨 밑
        If (Not 진도칸켜기 OrElse 학부모진도칸) AndAlso 디자인목록For(갈래) IsNot Nothing Then
            Dim 디자인단추 As New Button()
            디자인단추.Text = "✨ 이 양식을 AI로 고치기"
            디자인단추.Size = New Size(가로, 32)
            디자인단추.FlatStyle = FlatStyle.Flat
            디자인단추.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            디자인단추.ForeColor = Color.FromArgb(36, 82, 145)
            디자인단추.BackColor = Color.FromArgb(232, 240, 250)
            디자인단추.TextAlign = ContentAlignment.MiddleCenter
            디자인단추.Cursor = Cursors.Hand
            디자인단추.FlatAppearance.BorderColor = Color.FromArgb(178, 200, 228)
            AddHandler 디자인단추.Click, AddressOf AI로고치기클릭
            pnl문서옵션.Controls.Add(디자인단추)
        End If
        If 쓰기모르기 Then
            Dim 쓰기버튼 As New Button()
            쓰기버튼.Text = "✨ AI 초안 받아 채우기"
            쓰기버튼.Size = New Size(가로, 32)
            쓰기버튼.FlatStyle = FlatStyle.Flat
            쓰기버튼.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            쓰기버튼.ForeColor = Color.FromArgb(36, 82, 145)
            쓰기버튼.BackColor = Color.FromArgb(232, 240, 250)
            쓰기버튼.TextAlign = ContentAlignment.MiddleCenter
            쓰기버튼.Cursor = Cursors.Hand
            쓰기버튼.FlatAppearance.BorderColor = Color.FromArgb(178, 200, 228)
            AddHandler 쓰기버튼.Click, AddressOf AI초안클릭
            pnl문서옵션.Controls.Add(쓰기버튼)
            Dim 쓰기설명 As New Label()
            쓰기설명.Text = "AI가 서술 칸 초안을 연노랑으로 채웁니다."
            쓰기설명.AutoSize = False
            쓰기설명.Size = New Size(가로, 42)
            쓰기설명.Font = New Font("맑은 고딕", 8.5F)
            쓰기설명.ForeColor = Color.FromArgb(120, 130, 145)
            쓰기설명.BackColor = Color.Transparent
            pnl문서옵션.Controls.Add(쓰기설명)
        End If
        Catch
        End Try
    End Sub

    '문서 옵션칸을 비우고 빠진 칸과 그 글꼴을 놓아 줍니다
    Private Sub 문서옵션비우기()
        Dim 옛칸 As Control() = pnl문서옵션.Controls.Cast(Of Control)().ToArray()
        ' The fonts are collected before clearing so that the fonts each option control created
        ' can be disposed; the panel's own font is left out.
        Dim 옛글꼴 As Font() = 옛칸.Select(Function(c) c.Font).Where(Function(f) f IsNot pnl문서옵션.Font).Distinct().ToArray()
        pnl문서옵션.Controls.Clear()
        If 옛칸.Length = 0 Then Exit Sub
        Dim 버리기 As Action = Sub()
                                For Each c In 옛칸 : c.Dispose() : Next
                                For Each f In 옛글꼴 : f.Dispose() : Next
                            End Sub
        ' Once the window handle exists, disposal is posted through BeginInvoke so it runs after
        ' the current message. A removed control may still be on the call stack, for example
        ' inside its own CheckedChanged handler.
        If IsHandleCreated Then BeginInvoke(버리기) Else 버리기()
    End Sub

    '초안 열쇠 — 학년|학기|과목
    Private Shared Function 초안열쇠(hak As Integer, hakki As String, subj As String) As String
        ' Example: grade 3, "1학기", "국" gives "3|1학기|국".
        Return hak & "|" & hakki & "|" & subj
    End Function

    '단원별 차시 모으기 — 연간이면 1·2학기를 합칩니다
    Private Shared Function 초안단원모으기(hak As Integer, ban As Integer, hakki As String, subj As String) As List(Of Tuple(Of String, Integer))
        Dim 묶음 As New List(Of Tuple(Of String, Integer))
        ' "연간" reads both terms; any other value reads just that term.
        Dim 학기들 = If(hakki = "연간", New String() {"1학기", "2학기"}, New String() {hakki})
        For Each hk In 학기들
            For Each 단 In JeungBaeDoc.단원목록(hak, ban, hk, AppSettings.gYear, subj)
                ' Units are merged by name in order of first appearance and their periods are
                ' summed. Example: unit A with 10 periods in 1학기 and 4 in 2학기 becomes A with 14.
                Dim 자리 = 묶음.FindIndex(Function(w) w.Item1 = 단.Item1)
                If 자리 >= 0 Then
                    묶음(자리) = Tuple.Create(묶음(자리).Item1, 묶음(자리).Item2 + 단.Item2)
                Else
                    묶음.Add(단)
                End If
            Next
        Next
        Return 묶음
    End Function

End Class
End Namespace
