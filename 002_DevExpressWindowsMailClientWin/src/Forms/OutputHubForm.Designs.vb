' Drives the option panel of the output form. It fills pnl문서옵션 with pill buttons for designs,
' sub-documents and forms, and tells them apart by Tag: "doc:" plus a code, "form:" plus an index,
' or a bare design key. Clicks update the matching state, repaint or rebuild the panel, and then
' refresh the preview. Checkbox and design choices are saved per category under HKCU keys from
' 문서옵션키 and read back over defaults when a category is shown. Two AI handlers gather grade, class,
' term and subject, then pass the results to the API client or to another window.
Option Strict On
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
    Partial Public Class OutputHubForm
        Inherits EduXtraForm

        ' ========== AI, 출력을 위한 글 초안 ==========
        Private Sub AI초안클릭(sender As Object, e As EventArgs)
            Dim 문서 = 고른문서
            If 문서 Is Nothing Then Return
            ' Goes on only when the document's own code is "jeungbae", or when it has a form list
            ' and the chosen form is "jeungbae". Every other document returns with no message.
            If 문서.Code <> "jeungbae" AndAlso (문서.양식목록 Is Nothing OrElse 고른양식() <> "jeungbae") Then Return
            Dim 과목 As String = 고른과목코드()
            If 과목 = "" Then
                EduMsg.Show(Me, "과목을 먼저 고르십시오.", "출력") : Return
            End If
            Dim 학년 As Integer = 고른학년(), 반 As Integer = 고른반()
            Dim 학기 As String = 고른학기()
            ' The cursor is reset in Finally, so every early Return inside the Try still restores
            ' it.
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim 단원들 = 초안단원모으기(학년, 반, 학기, 과목)
                ' Stops before any API call when no unit data was collected for this grade, class,
                ' term and subject.
                If 단원들.Count = 0 Then
                    EduMsg.Show(Me, "이 과목의 단원 자료가 아직 없습니다." & vbCrLf &
                    "연간시간표·교육과정 자료를 먼저 채워 주십시오.", "출력") : Return
                End If
                '  증배/감축 시수 — 이 과목의 증감시수
                Dim 증감 As Integer = 0
                ' 증감 stays 0 when the subject has no entry or the lookup throws, so the draft
                ' request still goes out with no adjustment.
                Try
                    TimePlanHtmlBuilder.증감시수(학년).TryGetValue(과목, 증감)
                Catch
                End Try
                Dim 과목명 As String = 과목이름(학년, 과목)
                Dim 결과 = EduApiClient.DraftJeungbae(학년, 학기, 과목, 과목명, 증감, 단원들)
                ' Nothing means the request failed, and the client's LastFormError text is
                ' appended to the message.
                If 결과 Is Nothing Then
                    EduMsg.Show(Me, "AI 초안을 받지 못했습니다." & vbCrLf & EduApiClient.LastFormError, "출력") : Return
                End If
                ' Only Item1 of the result is parsed here; a Nothing result means the text could
                ' not be read as a draft.
                Dim 초안 = JeungBaeDoc.초안해석(결과.Item1)
                If 초안 Is Nothing Then
                    EduMsg.Show(Me, "받은 초안의 형식이 올바르지 않습니다.", "출력") : Return
                End If
                ' The draft is cached together with a key built from grade, term and subject only,
                ' so the class is not part of the key.
                _증배초안 = 초안 : _증배초안열쇠 = 초안열쇠(학년, 학기, 과목)
                증배감축열기(학년, 반, 학기, 과목, Me, _증배초안)
            Catch ex As Exception
                ' Any exception in the steps above ends as a message box, and the Finally still
                ' restores the cursor.
                EduMsg.Show(Me, "AI 초안을 만들다 문제가 생겼습니다: " & ex.Message, "출력")
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub
        ' ========== 양식 찾아두기 — AI로 고치기 ==========
        ' 현재 갈래(_문서옵션갈래)와 디자인(_디자인)에서 스톡 양식 하나를 찾아내어,
        ' 이 반의 자료로 모델을 만들고, 그것을 AI 양식 창에 건넨다.
        Private Sub AI로고치기클릭(sender As Object, e As EventArgs)
            ' The outer Catch swallows every failure here without a message, including errors from
            ' building the model or opening the window.
            Try
                '  현재 이 자리에서 골라지는 그 양식의 키
                Dim 키 As String =
                    StockFormCatalog.키찾기(_문서옵션갈래, _디자인)
                ' An empty key means the current category and design have no stock form, so
                ' nothing happens.
                If 키 = "" Then Return
                Dim 모델 As String = "", 한국어이름 As String = ""
                Me.Cursor = Cursors.WaitCursor
                ' The inner Finally restores the cursor before any message box or window is shown.
                Try
                    모델 = StockFormCatalog.모델만들기(키, 고른학년(), 고른반())
                    Dim 항목 =
                        StockFormCatalog.목록().Find(
                            Function(x) x.키 = 키)
                    ' The display name stays empty when the key is not in the catalog list, and
                    ' the window opens anyway.
                    If 항목 IsNot Nothing Then 한국어이름 = 항목.이름
                Finally
                    Me.Cursor = Cursors.Default
                End Try
                ' An empty model means the class has no data for this form.
                If 모델 = "" Then
                    EduMsg.Show(Me, "이 양식을 만들 자료가 아직 없습니다." & vbCrLf &
                        "해당 자료를 먼저 입력해 주십시오.", "출력") : Return
                End If
                ' The window opens modeless and is owned by this form.
                Dim 열 As New AiFormForm(모델, 한국어이름)
                열.Show(Me)
            Catch
            End Try
        End Sub

        ' ========== 문서의 옵션으로 본다 ==========
        Private Function 학부모용켜짐() As Boolean
            ' 지금 화면의 토글(살아 있으면 그것을, 아니면 등록부를).
            Try
                ' A live checkbox tagged "학부모용" wins over the saved value, and the first one found
                ' decides the result.
                For Each c As Control In pnl문서옵션.Controls
                    Dim t = TryCast(c, CheckBox)
                    If t IsNot Nothing AndAlso t.Tag IsNot Nothing _
                       AndAlso t.Tag.ToString() = "학부모용" Then Return t.Checked
                Next
            Catch
            End Try
            Try
                ' The fallback always reads the "진도" category key, whatever category is showing.
                ' Only the string "1" counts as on, and a missing key or value falls through to
                ' False.
                Using k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(문서옵션키("진도"))
                    If k IsNot Nothing Then
                        Dim v = TryCast(k.GetValue("학부모용"), String)
                        If v IsNot Nothing Then Return v = "1"
                    End If
                End Using
            Catch
            End Try
            Return False
        End Function
        Private Sub 진도패널배치(진도냐 As Boolean, 학부모냐 As Boolean, Optional 알약있나 As Boolean = False)
            Try
                ' The panel sits under the condition area. For example, with _조건칸높이 = 100 the top
                ' is 114, or 178 in the branches that add 64 for the rows above.
                Dim 윗 As Integer = 14 + _조건칸높이   ' 조건칸 아래에 붙임
                ' Branch order matters. Progress with the toggle off and pills present is tested
                ' first, then non-progress, then progress with the toggle on. The last case is
                ' progress with the toggle off and no pills.
                If 진도냐 AndAlso Not 학부모냐 AndAlso 알약있나 Then
                    ' 진도+토글끔: 옵션=알약만 (빈 바닥 없음)
                    pnl문서옵션.Location = New Point(24, 윗)
                    pnl문서옵션.Size = New Size(300, 96)
                ElseIf Not 진도냐 Then
                    ' 비-진도: 양식 고르기 + 양식 알약 + 디자인 고르기
                    '   (행사는 알약 두 종류)
                    pnl문서옵션.Location = New Point(24, 윗 + 64)
                    pnl문서옵션.Size = New Size(300, 430)
                ElseIf 학부모냐 Then
                    '  가장 긴 경우: 디자인 <-> 양식 고르기 <-> 양식 알약<-> 양식 고르기 <-> 토글
                    pnl문서옵션.Location = New Point(24, 윗 + 64)
                    pnl문서옵션.Size = New Size(300, 380)
                Else
                    ' 진도+토글끔: 옵션=토글뿐
                    pnl문서옵션.Location = New Point(24, 윗)
                    pnl문서옵션.Size = New Size(300, 30)
                End If
                ' The caption sits 30 px above the panel but never above 4. A panel top of 20
                ' gives Max(4, -10) = 4.
                lblDocOptCap.Top = Math.Max(4, pnl문서옵션.Top - 30)  ' 캡션은 프레이밍 위 — 떠밀리는 일 없이
            Catch
            End Try
        End Sub

        ' ========== 디자인 늘어놓기 ========
        '  갈래 옵션창에 디자인 선택지
        Private Shared Function 디자인목록For(갈래 As String) As String()()
            ' Each table row holds the design key in (0) and the button label in (1), as the pill
            ' builder reads them.
            Select Case 갈래
                Case "시간표" : Return 디자인목록
                Case "학사" : Return 학사디자인목록
                Case "행사" : Return 행사디자인목록
                Case "진도" : Return 진도디자인목록
            End Select
            Return Nothing   ' 디자인 없는 갈래
        End Function
        Private Shared Function 디자인기본(갈래 As String) As String
            Dim 목록 = 디자인목록For(갈래)
            ' The first row's key is the default, and a category without designs gets an empty
            ' string.
            Return If(목록 Is Nothing OrElse 목록.Length = 0, "", 목록(0)(0))  ' 첫째 = 기본
        End Function
        Private Sub 디자인칸만들기(갈래 As String)
            Try
                Dim 목록 = 디자인목록For(갈래)
                If 목록 Is Nothing OrElse 목록.Length = 0 Then Return
                ' _디자인 is restored before the pills exist, so 디자인칠하기 can highlight the saved
                ' choice right after they are added.
                _디자인 = 디자인복원(갈래)
                ' Pill width is the panel's client width minus 14, but at least 240. A client
                ' width of 300 gives 286.
                Dim 너비 As Integer = Math.Max(240, pnl문서옵션.ClientSize.Width - 14)
                Dim 제목 As New Label With {.Text = "디자인 고르기", .AutoSize = False,
                .Size = New Size(너비, 24),
                .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold),
                .ForeColor = Color.FromArgb(40, 60, 90),
                .BackColor = Color.Transparent,
                .TextAlign = ContentAlignment.MiddleLeft}
                pnl문서옵션.Controls.Add(제목)
                For Each 옵션 In 목록
                    ' The design pill's Tag is the bare design key, with no prefix. Other handlers
                    ' rely on that to tell design pills from "doc:" and "form:" pills.
                    Dim 알약 = New Button With {
                        .Text = 옵션(1), .Tag = 옵션(0),
                        .Size = New Size(너비, 32),
                        .FlatStyle = FlatStyle.Flat,
                        .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold),
                        .TextAlign = ContentAlignment.MiddleCenter,
                        .Cursor = Cursors.Hand,
                        .Margin = New Padding(0, 0, 0, 4)
                    }
                    With 알약.FlatAppearance : .BorderSize = 1 : End With
                    ' All design pills share one click handler, which reads the chosen key from
                    ' Tag.
                    AddHandler 알약.Click, AddressOf 디자인고름
                    pnl문서옵션.Controls.Add(알약)
                Next
                디자인칠하기()
                ' An 8 px empty label spaces the design block from whatever is added next.
                pnl문서옵션.Controls.Add(New Label With {.Text = "", .AutoSize = False,
                    .Size = New Size(너비, 8), .BackColor = Color.Transparent})
            Catch
            End Try
        End Sub
        ' ============================================================
        ' 하위 문서 알약 — 맨 아래 붙는다.
        ' ============================================================
        Private Sub 문서알약만들기(g As 문서, 지금 As 문서)
            Try
                Dim 너비 As Integer = Math.Max(240, pnl문서옵션.ClientSize.Width - 14)
                For Each 하위 In g.갈래문서
                    ' A pill is marked selected when its code matches the current sub-document.
                    ' When 지금 is Nothing, no pill is selected.
                    Dim 고른것 As Boolean = (지금 IsNot Nothing AndAlso 하위.Code = 지금.Code)
                    ' The "doc:" prefix lets 디자인칠하기 skip this pill and lets 하위문서고름 pull out the
                    ' code.
                    Dim 알약 = New Button With {
                    .Text = 하위.아이콘 & "  " & 하위.Name, .Tag = "doc:" & 하위.Code,
                    .Size = New Size(너비, 34),
                    .FlatStyle = FlatStyle.Flat,
                    .Font = New Font("맑은 고딕", 9.5F, If(고른것, FontStyle.Bold, FontStyle.Regular)),
                    .TextAlign = ContentAlignment.MiddleLeft,
                    .Cursor = Cursors.Hand,
                    .Margin = New Padding(0, 0, 0, 4),
                    .ForeColor = If(고른것, Color.White, Color.FromArgb(44, 58, 73)),
                    .BackColor = If(고른것, Color.FromArgb(36, 82, 145), Color.FromArgb(242, 247, 252))
                }
                    With 알약.FlatAppearance
                        .BorderSize = 1
                        .BorderColor = If(고른것, Color.FromArgb(36, 82, 145), Color.FromArgb(196, 214, 234))
                    End With
                    AddHandler 알약.Click, AddressOf 하위문서고름
                    pnl문서옵션.Controls.Add(알약)
                Next
                ' A 10 px spacer closes the sub-document block.
                pnl문서옵션.Controls.Add(New Label With {.Text = "", .AutoSize = False,
                    .Size = New Size(너비, 10), .BackColor = Color.Transparent})
            Catch
            End Try
        End Sub

        ' ============================================================
        '  양식 - 양식 알약
        ' ============================================================
        Private Sub 양식알약만들기(d As 문서)
            Try
                ' Documents without a form list get no form pills.
                If d Is Nothing OrElse d.양식목록 Is Nothing Then Return
                Dim 너비 As Integer = Math.Max(240, pnl문서옵션.ClientSize.Width - 14)
                Dim 지금양식 As String = 고른양식()
                ' The heading is skipped when the visible caption already reads "양식 고르기", so the
                ' same title is not shown twice.
                Dim 표제 As String = "" : Try : 표제 = If(lblDocOptCap.Visible, lblDocOptCap.Text, "") : Catch : End Try
                If 표제 <> "양식 고르기" Then
                    Dim lbl양식 As New Label With {.Text = "양식 고르기", .AutoSize = False,
                    .Size = New Size(너비, 24),
                    .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold),
                    .ForeColor = Color.FromArgb(40, 60, 90),
                    .BackColor = Color.Transparent,
                    .TextAlign = ContentAlignment.MiddleLeft}
                    pnl문서옵션.Controls.Add(lbl양식)
                End If
                For i = 0 To d.양식목록.Length - 1
                    Dim 양식 As Tuple(Of String, String) = d.양식목록(i)
                    ' Selection compares the form key in Item1 with the current form, and Item2 is
                    ' only the label.
                    Dim 고른것 As Boolean = (양식.Item1 = 지금양식)
                    ' The Tag stores the list index (for example "form:2"), not the key. The click
                    ' handler uses that index as the cboForm position, so both lists must keep the
                    ' same order.
                    Dim 알약 = New Button With {
                        .Text = 양식.Item2, .Tag = "form:" & i,
                        .Size = New Size(너비, 34),
                        .FlatStyle = FlatStyle.Flat,
                        .Font = New Font("맑은 고딕", 9.5F, If(고른것, FontStyle.Bold, FontStyle.Regular)),
                        .TextAlign = ContentAlignment.MiddleCenter,
                        .Cursor = Cursors.Hand,
                        .Margin = New Padding(0, 0, 0, 4),
                        .ForeColor = If(고른것, Color.White, Color.FromArgb(44, 58, 73)),
                        .BackColor = If(고른것, Color.FromArgb(36, 82, 145), Color.FromArgb(242, 247, 252))
                    }
                    With 알약.FlatAppearance
                        .BorderSize = 1
                        .BorderColor = If(고른것, Color.FromArgb(36, 82, 145), Color.FromArgb(196, 214, 234))
                    End With
                    AddHandler 알약.Click, AddressOf 양식알약고름
                    pnl문서옵션.Controls.Add(알약)
                Next
                pnl문서옵션.Controls.Add(New Label With {.Text = "", .AutoSize = False,
                    .Size = New Size(너비, 10), .BackColor = Color.Transparent})
            Catch
            End Try
        End Sub

        Private Sub 양식알약고름(sender As Object, e As EventArgs)
            Dim b = TryCast(sender, Button)
            If b Is Nothing OrElse b.Tag Is Nothing Then Return
            Dim 태그 As String = b.Tag.ToString()
            If Not 태그.StartsWith("form:") Then Return
            Dim i As Integer
            ' Substring(5) drops the "form:" prefix, and a tag whose rest is not an integer is
            ' ignored.
            If Not Integer.TryParse(태그.Substring(5), i) Then Return
            Try                                    ' 양식콤보 바꾸기
                ' An index outside the combo's item range leaves the selection unchanged, but the
                ' panel is still rebuilt.
                If i >= 0 AndAlso i < cboForm.Properties.Items.Count Then cboForm.SelectedIndex = i
            Catch : End Try
            Try
                옵션묶음갱신(고른문서)             ' 옵션묶음 다시 그림
            Catch : End Try
            pnlPreview.Invalidate()
        End Sub

        Private Sub 하위문서고름(sender As Object, e As EventArgs)
            Dim b = TryCast(sender, Button)
            If b Is Nothing OrElse b.Tag Is Nothing Then Return
            Dim 태그 As String = b.Tag.ToString()
            If Not 태그.StartsWith("doc:") Then Return
            Dim g = 고른줄
            If g Is Nothing OrElse g.갈래문서 Is Nothing Then Return
            ' Substring(4) drops "doc:". The sub-document code is kept in memory per group code
            ' and also saved as value "갈래_" plus the group code under 옵션키.
            _갈래고른것(g.Code) = 태그.Substring(4)          ' 하위 문서
            Try                                           ' 고른 하위 문서 기억
                Using 열쇠 = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(옵션키)
                    열쇠.SetValue("갈래_" & g.Code, 태그.Substring(4))
                End Using
            Catch : End Try
            Try
                조건갱신()
            Catch : End Try
            pnlPreview.Invalidate()
        End Sub

        Private Sub 디자인고름(sender As Object, e As EventArgs)
            Dim b = TryCast(sender, Button)
            If b Is Nothing OrElse b.Tag Is Nothing Then Return
            ' The steps run in order: set, repaint the pills, save to the registry, redraw, then
            ' schedule a fresh preview.
            _디자인 = b.Tag.ToString()
            디자인칠하기()
            디자인저장()
            pnlPreview.Invalidate()
            미리보기예약()
        End Sub

        Private Sub 디자인칠하기()
            Try
                For Each c As Control In pnl문서옵션.Controls
                    Dim 알약 = TryCast(c, Button)
                    If 알약 Is Nothing OrElse 알약.Tag Is Nothing Then Continue For
                    ' Only bare-key buttons, meaning design pills, are repainted; sub-document and
                    ' form pills keep the colours set when they were built.
                    If 알약.Tag.ToString().StartsWith("doc:") OrElse 알약.Tag.ToString().StartsWith("form:") Then Continue For
                    Dim 켜 As Boolean = (알약.Tag.ToString() = _디자인)
                    알약.BackColor = If(켜, Color.FromArgb(36, 82, 145), Color.White)
                    알약.ForeColor = If(켜, Color.White, Color.FromArgb(60, 80, 100))
                    알약.FlatAppearance.BorderColor =
                        If(켜, Color.FromArgb(36, 82, 145), Color.FromArgb(196, 210, 226))
                    ' Each design pill is rounded again on every repaint with radius 14.
                    RoundControl(알약, 14)
                Next
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Used to set _디자인 when the design pills are built.
        ''' </summary>
        Private Shared Function 디자인복원(갈래 As String) As String
            Dim 목록 = 디자인목록For(갈래)
            If 목록 Is Nothing OrElse 목록.Length = 0 Then Return ""
            Try
                Using k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(문서옵션키(갈래))
                    If k IsNot Nothing Then
                        Dim v = TryCast(k.GetValue("디자인"), String)
                        If v IsNot Nothing Then
                            For Each 옵션 In 목록
                                ' A saved key is honored only if it is still in the table. A key
                                ' that is no longer listed falls back to the first design.
                                If 옵션(0) = v Then Return v
                            Next
                        End If
                    End If
                End Using
            Catch
            End Try
            Return 목록(0)(0)   ' 처음 여는 갈래 → 첫번째 디자인
        End Function

        Private Sub 디자인저장()
            Try
                ' Saves under the category that is showing, and CreateSubKey creates the key on
                ' first use.
                Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(문서옵션키(_문서옵션갈래))
                    k.SetValue("디자인", _디자인)
                End Using
            Catch
            End Try
        End Sub

        ' ========== 문서 옵션 -> 옵션 ==============
        ' 갈래별 제목
        Private Shared Function 옵션제목(갈래 As String) As String
            Select Case 갈래
                Case "행사양식" : Return "표에 넣을 것"
                Case "행사" : Return "안내문 꾸미기"
                Case "학사" : Return "안내문 꾸미기"
                Case "진도" : Return "학부모 안내문"
                Case "시간표" : Return "시간표 꾸미기"
                Case "연간" : Return "보이는 것"
                Case "월별", "주별" : Return "칸에 넣을 것"
                Case "관련" : Return "넣을 칸"
                Case "지면" : Return "지면 (한글·워드)"
                ' Categories not listed above get the generic title.
                Case Else : Return "옵션"
            End Select
        End Function

        ' 갈래별 옵션묶음. 옵션키.
        Private Shared Function 문서옵션키(갈래 As String) As String
            ' Each category gets its own subkey, so options and design choices never mix between
            ' categories.
            Return "Software\EasyEdu2026\출력옵션\" & 갈래
        End Function

        ' 옵션묶음 깔기
        '   기본값에서 시작해 등록부에 저장된 값으로 덮어쓴다
        Private Shared Function 문서옵션복원(갈래 As String,
        정의 As List(Of Tuple(Of String, String, Boolean))) As HashSet(Of String)
            Dim 값을 As New HashSet(Of String)()
            For Each t In 정의
                ' Item2 is the registry value name and Item3 the default. Every option that
                ' defaults to on starts in the set.
                If t.Item3 Then 값을.Add(t.Item2)   ' 기본 = 켬
            Next
            Try
                Using k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(문서옵션키(갈래))
                    ' With no saved key at all, the defaults are returned as they are.
                    If k Is Nothing Then Return 값을
                    For Each t In 정의
                        Dim v = TryCast(k.GetValue(t.Item2), String)
                        If v Is Nothing OrElse v = "" Then Continue For  ' 값 없음 → 기본값 유지
                        ' "1" turns an option on and any other non-empty text turns it off. An
                        ' option that defaults to on but was saved as "0" is removed.
                        If v = "1" Then 값을.Add(t.Item2) Else 값을.Remove(t.Item2)
                    Next
                End Using
            Catch
            End Try
            Return 값을
        End Function

        Private Sub 문서옵션바뀜(sender As Object, e As EventArgs)
            ' Change events fired while loading are ignored, so restoring the checkboxes does not
            ' write them straight back.
            If isLoading Then Return
            ' 지금 상태를 등록부에 저장
            Try
                Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(문서옵션키(_문서옵션갈래))
                    For Each c As Control In pnl문서옵션.Controls
                        Dim cb = TryCast(c, CheckBox)
                        If cb Is Nothing OrElse cb.Tag Is Nothing Then Continue For
                        ' Every tagged checkbox is written as "1" or "0", so the next restore
                        ' finds an explicit value for each one instead of the default.
                        k.SetValue(cb.Tag.ToString(), If(cb.Checked, "1", "0"))
                    Next
                End Using
            Catch
            End Try

            ' 학부모용 토글이 바뀌면 옵션묶음을 다시 그림
            Dim 바뀐칸 As CheckBox = TryCast(sender, CheckBox)
            ' Only the 학부모용 toggle rebuilds the panel, because it changes which controls the panel
            ' holds; other checkboxes only refresh the preview.
            If 바뀐칸 IsNot Nothing AndAlso 바뀐칸.Tag IsNot Nothing _
               AndAlso 바뀐칸.Tag.ToString() = "학부모용" Then
                Try
                    옵션묶음갱신(고른문서)
                Catch
                End Try
            End If
            pnlPreview.Invalidate()
            미리보기예약()
        End Sub

        Private Function 문서옵션값() As Dictionary(Of String, Boolean)
            Dim d As New Dictionary(Of String, Boolean)
            Try
                For Each c As Control In pnl문서옵션.Controls
                    Dim cb = TryCast(c, CheckBox)
                    If cb IsNot Nothing AndAlso cb.Tag IsNot Nothing Then
                        ' Tag maps to checked state, and if two checkboxes share a tag the later
                        ' one wins.
                        d(cb.Tag.ToString()) = cb.Checked
                    End If
                Next
            Catch
            End Try
            Return d
        End Function

        Private Function 고른디자인() As String
            Dim 목록 = 디자인목록For(_문서옵션갈래)
            ' Returns empty for categories without designs, even if _디자인 still holds a key from
            ' another category.
            Return If(목록 Is Nothing OrElse 목록.Length = 0, "", _디자인)   ' 없으면 빈 문자열
        End Function

        Private Function 현재옵션() As 출력옵션
            ' A new options object is built from the current checkboxes on each call.
            Return New 출력옵션 With {.성취 = chk성취.Checked, .평가 = chk평가.Checked,
            .관련 = chk관련.Checked, .비고 = chk비고.Checked, .학습활동 = chk학습활동.Checked,
            .쪽수 = chk쪽수.Checked, .차시 = chk차시.Checked, .병합 = chk병합.Checked,
            .누계 = chk누계.Checked, .빈줄감춤 = chk빈줄.Checked, .용지 = _용지, .열과목 = 고른열과목()}
        End Function

        Private Function 고른열과목() As List(Of String)
            Dim 모음 As New List(Of String)
            Try
                ' Subjects are collected in panel control order and only when checked, so the
                ' result can be an empty list.
                For Each c As Control In pnl과목열.Controls
                    Dim cb = TryCast(c, CheckBox)
                    If cb IsNot Nothing AndAlso cb.Checked AndAlso cb.Tag IsNot Nothing Then
                        모음.Add(cb.Tag.ToString())
                    End If
                Next
            Catch
            End Try
            Return 모음
        End Function

    End Class
End Namespace
