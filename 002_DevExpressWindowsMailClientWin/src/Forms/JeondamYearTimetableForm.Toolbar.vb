' Supplies the toolbar behaviour of the yearly timetable form: an unlock button, a password
' prompt, the grade buttons, the teacher header layout, the semester view menu, launchers for two
' other windows, and helpers that abbreviate subjects and parse cell keys. Grade clicks and
' teacher changes follow the same path. They update selectedGrade, recolour gradeButtons, rebuild
' the subject combo and the hours summary grid, and then reload through OnSemesterChanged. The
' shared flag isLoading keeps those rebuilds from re-entering the teacher and semester handlers.
' The fields hakki, teacherName and isDirty are also shared with the rest of the class.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.XtraEditors
Imports System.Drawing.Drawing2D
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm

    ' ═══════════════════════════════════════════════════════════════
    '  컬럼 상수
    ' ═══════════════════════════════════════════════════════════════

    Private Sub btnUnlock_Click(sender As Object, e As EventArgs) Handles btnUnlock.Click
        ' The confirmation appears only when EnsureEditable returns True, and a null teacherName
        ' is shown as an empty name.
        If EnsureEditable() Then
            EduMsg.Show($"{If(teacherName, "").Trim()} 선생님 시간표를 고칠 수 있습니다.", "전담 연간시간표", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If
    End Sub
    ''' <summary>
    ''' Builds a small modal dialog in code and returns the typed text on OK. It returns Nothing on
    ''' Cancel, Escape or the close box, so callers can tell a cancelled prompt from an empty
    ''' password "". The Using block disposes the dialog and its child controls, and the text is
    ''' read before that happens.
    ''' </summary>
    Private Function InputPass(prompt As String) As String
        Using frm = New XtraForm()
            frm.Text = "비밀번호"
            frm.StartPosition = FormStartPosition.CenterParent
            frm.Size = New Size(420, 190)
            frm.FormBorderStyle = FormBorderStyle.FixedDialog
            frm.ShowIcon = False
            frm.ShowInTaskbar = False
            frm.MinimizeBox = False
            frm.MaximizeBox = False
            frm.Font = New Font("맑은 고딕", 10)

            Dim lbl As New Label() With {
                .Text = prompt,
                .Location = New Point(20, 18),
                .AutoSize = False,
                .Size = New Size(370, 40)
            }

            Dim txt As New TextEdit()
            txt.Location = New Point(20, 62)
            txt.Width = 370
            txt.Properties.PasswordChar = "●"c

            Dim btnOk As New SimpleButton() With {
                .Text = "확인",
                .Location = New Point(212, 108),
                .Size = New Size(80, 30)
            }
            ' Because each button has a DialogResult, a click on it closes the modal dialog
            ' without any click handler.
            btnOk.DialogResult = DialogResult.OK

            Dim btnCancel As New SimpleButton() With {
                .Text = "취소",
                .Location = New Point(300, 108),
                .Size = New Size(80, 30)
            }
            btnCancel.DialogResult = DialogResult.Cancel

            ' AcceptButton and CancelButton map Enter to OK and Escape to Cancel.
            frm.AcceptButton = btnOk
            frm.CancelButton = btnCancel

            frm.Controls.AddRange(New Control() {lbl, txt, btnOk, btnCancel})

            ' ★ Shown에서 포커스 설정하면 대화상자 폐쇄 시 오염 안 됨
            AddHandler frm.Shown, Sub()
                                      txt.Focus()
                                      txt.SelectAll()
                                  End Sub

            ' Passing Me as owner is what lets CenterParent center the dialog over this form.
            If frm.ShowDialog(Me) = DialogResult.OK Then
                Return txt.Text
            End If

            Return Nothing
        End Using
    End Function

    ''' <summary>
    ''' Creates six buttons from left to right, each 70 wide with a 4 pixel gap, so x runs 15, 89,
    ''' 163, 237, 311, 385. Each Tag holds its grade number, which OnGradeClicked reads back. Grade
    ''' g is stored at gradeButtons index g-1.
    ''' </summary>
    Private Sub CreateGradeButtons()
        Dim x As Integer = 15

        For i = 1 To 6
            Dim btn As New SimpleButton With {
                .Text = $"{i}학년",
                .Tag = i,
                .Font = New Font("맑은 고딕", 9.5, FontStyle.Bold),
                .Size = New Size(70, 32),
                .Location = New Point(x, 7)
            }
            btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
            btn.Appearance.BackColor = clrGray
            btn.Appearance.ForeColor = Color.White
            btn.Appearance.Options.UseBackColor = True
            btn.Appearance.Options.UseForeColor = True

            AddHandler btn.Click, AddressOf OnGradeClicked
            gradePanel.Controls.Add(btn)
            gradeButtons.Add(btn)

            x += btn.Width + 4
        Next

        ' A selectedGrade outside 1..6 leaves every button gray instead of indexing out of range.
        If selectedGrade >= 1 AndAlso selectedGrade <= 6 Then
            gradeButtons(selectedGrade - 1).Appearance.BackColor = clrBlue
        End If
    End Sub

    ''' <summary>
    ''' With unsaved changes the user chooses first. Yes saves and then switches, No switches and
    ''' drops the edits, and Cancel returns with the grade and highlight unchanged.
    ''' </summary>
    Private Sub OnGradeClicked(sender As Object, e As EventArgs)
        If isDirty Then
            Dim dr = EduMsg.Show("학년을 바꾸기 전에 저장하시겠습니까?", "확인", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If dr = DialogResult.Yes Then SaveData()
            If dr = DialogResult.Cancel Then Return
        End If

        Dim clicked = CType(sender, SimpleButton)
        ' Tag is the boxed Integer set in CreateGradeButtons.
        selectedGrade = CInt(clicked.Tag)

        For Each btn In gradeButtons
            btn.Appearance.BackColor = clrGray
        Next
        clicked.Appearance.BackColor = clrBlue

        ' 과목 콤보 재설정
        SetupSubjectCombo()
        UpdateSubjectButtonsVisibility()

        ' 시수 집계 그리드 재생성
        Try
            ' Errors while rebuilding the summary grid are swallowed, so the data reload below
            ' still runs.
            SetupHoursSummaryGrid()
            Apply시수머리글표기()
        Catch
        End Try

        ' Holding isLoading True during the reload makes cboTeacher_SelectedIndexChanged and the
        ' semester menu items skip their own reload if they fire as a side effect.
        isLoading = True
        OnSemesterChanged(Nothing, EventArgs.Empty)
        isLoading = False
    End Sub
    ''' <summary>
    ''' Picks one of three header layouts from the EASYEDU_085DESIGN environment variable. Only the
    ''' exact strings "1" and "2" pick layouts 1 and 2, and an unset or any other value falls to 3.
    ''' In layouts 1 and 2, cx advances past the label's preferred width plus a gap, so the combo
    ''' starts right after the label.
    ''' </summary>
    Private Sub ApplyTeacherHeaderDesign()
        ' ───────────────────────────────────────────
        '  환경변수 EASYEDU_085DESIGN=1 (이름형) / 2 (아이콘형) / 3 (직접선택형, 기본)
        ' ───────────────────────────────────────────
        Dim 선택번호 As Integer = 3
        Select Case Environment.GetEnvironmentVariable("EASYEDU_085DESIGN")
            Case "1" : 선택번호 = 1
            Case "2" : 선택번호 = 2
            Case Else : 선택번호 = 3
        End Select

        Dim cx As Integer = 16
        Select Case 선택번호
            Case 1
                ' ── 디자인A: "전담교사" 라벨(진하게) + 콤보(이름) ──
                lblTeacher.Font = New Font("맑은 고딕", 11, FontStyle.Bold)
                lblTeacher.Text = "전담교사"
                lblTeacher.Location = New Point(cx, 19)
                cx += lblTeacher.PreferredWidth + 8

                cboTeacher.Properties.Appearance.Font = New Font("맑은 고딕", 12, FontStyle.Bold)
                cboTeacher.Properties.Appearance.ForeColor = Color.FromArgb(31, 90, 160)
                cboTeacher.Size = New Size(190, 38)
                cboTeacher.Location = New Point(cx, 13)

            Case 2
                ' ── 디자인B: 콤보창 앞 이모티콘(👤) + 콤보(이름) ──
                lblTeacher.Font = New Font("맑은 고딕", 14)
                lblTeacher.Text = "👤"
                lblTeacher.Location = New Point(cx, 15)
                cx += lblTeacher.PreferredWidth + 4

                cboTeacher.Properties.Appearance.Font = New Font("맑은 고딕", 13, FontStyle.Bold)
                cboTeacher.Properties.Appearance.ForeColor = Color.FromArgb(21, 80, 150)
                cboTeacher.Size = New Size(210, 42)
                cboTeacher.Location = New Point(cx, 11)

            Case 3
                ' ── 디자인C: "전-이름" ──
                lblTeacher.Visible = False
                ' The prefix is added only to the displayed text, so EditValue keeps the bare
                ' name. cboTeacher_SelectedIndexChanged copies that bare name into teacherName. An
                ' empty value shows no prefix.
                AddHandler cboTeacher.Properties.CustomDisplayText,
                    Sub(ss, ee) ' "전-" 한 번만 붙이기: 콤보 필드에는 이름만
                        Dim v = If(ee.Value Is Nothing, "", ee.Value.ToString())
                        If v <> "" Then ee.DisplayText = "전-" & v
                    End Sub

                ' Owner-draws each dropdown row with a light blue fill when selected and white
                ' otherwise, then draws the prefixed name inset by 6,3. If anything throws before
                ' Handled is set, the item falls back to default drawing.
                AddHandler cboTeacher.Properties.DrawItem,
                    Sub(ss, ee)
                        Try
                            Dim v = If(ee.Item Is Nothing, "", ee.Item.ToString())
                            Using br = New SolidBrush(If((ee.State And DrawItemState.Selected) = DrawItemState.Selected,
                                                          Color.FromArgb(204, 228, 247), Color.White))
                                ee.Graphics.FillRectangle(br, ee.Bounds)
                            End Using
                            Using f = New Font("맑은 고딕", 11, FontStyle.Bold)
                                Using br = New SolidBrush(Color.FromArgb(31, 90, 160))
                                    ee.Graphics.DrawString(If(v <> "", "전-" & v, ""), f, br, ee.Bounds.X + 6, ee.Bounds.Y + 3)
                                End Using
                            End Using
                            ee.Handled = True
                        Catch
                        End Try
                    End Sub

                cboTeacher.Properties.Appearance.Font = New Font("맑은 고딕", 11, FontStyle.Bold)
                cboTeacher.Properties.Appearance.ForeColor = Color.FromArgb(31, 90, 160)

                cboTeacher.Size = New Size(170, 34)
                ' The y of 50 puts the combo lower than in the other layouts, which use 13 and 11.
                cboTeacher.Location = New Point(cx, 50)
        End Select
        ' ── 행 1~5 버튼 Anchor 고정 (부모 R 앵커 상속 방지) ──
        Try
            ' Pins each listed control to the top-left, skipping any that are Nothing. Failures
            ' are ignored so the label update below still runs.
            For Each c As Control In New Control() {btnViewYear, cboSubject, btnSubjectFind, btnSisuAdjust, btnHangsaGo, btnCurrEdit, lblMaxPeriod, cboMaxPeriod, chkCompact}
                If c IsNot Nothing Then c.Anchor = AnchorStyles.Top Or AnchorStyles.Left
            Next
        Catch
        End Try
        ' 학기별 버튼 라벨 동기화 (디자인 A/B/C 모두 적용)
        UpdateSemesterButtonLabel()
    End Sub

    ' 학기별 버튼 라벨 동기화 ("연간" / "1학기" / "2학기")
    Private Sub UpdateSemesterButtonLabel()
        Try
            ' Returns early if the button is gone, because this is also called from menu click
            ' handlers.
            If btnViewYear Is Nothing OrElse btnViewYear.IsDisposed Then Return
            ' Any hakki other than exactly "1학기" or "2학기", including Nothing, is shown as "연간".
            ' The text is written only when it differs.
            Dim desired As String = If(hakki = "1학기" OrElse hakki = "2학기", hakki, "연간")
            If btnViewYear.Text <> desired Then btnViewYear.Text = desired
        Catch
        End Try
    End Sub
    Private Sub btnViewYear_Click(sender As Object, e As EventArgs) Handles btnViewYear.Click
        ' btnViewYear 클릭 시 연간/1학기/2학기 메뉴
        Dim menu As New ContextMenuStrip()
        menu.Font = New Font("맑은 고딕", 10)
        ' The menu and its font are released after it closes, once any item click has been handled.
        AddHandler menu.Closed, Sub(s2, e2) DisposeMenuLater(menu)

        ' The For Each variable is fresh on each pass, so each lambda keeps its own label.
        ' Clicking "2학기" sets hakki to "2학기", relabels the button, and reloads unless a load is
        ' already in progress.
        For Each item As String In {"연간", "1학기", "2학기"}
            Dim mi As New ToolStripMenuItem(item)
            AddHandler mi.Click, Sub(s, ev)
                                     hakki = item
                                     UpdateSemesterButtonLabel()
                                     If Not isLoading Then OnSemesterChanged(s, ev)
                                 End Sub
            menu.Items.Add(mi)
        Next

        ' Opens the menu just below the button's bottom edge.
        menu.Show(btnViewYear, New Point(0, btnViewYear.Height))
    End Sub

    ''' <summary>
    ''' Opens the hours-adjustment window as a single modeless instance tracked in sisuAdjustForm.
    ''' Every log call sits in its own Try, so a logging failure can't stop the window from opening.
    ''' </summary>
    Private Sub btnSisuAdjust_Click(sender As Object, e As EventArgs) Handles btnSisuAdjust.Click
        ' [085 자가진단] 눌림 + 결과 로그
        Try
            StartupTimer.Log("085 전담연간시간표", "[시간배당] 눌림")
        Catch
        End Try

        Try
            ' ★ 싱글턴 패턴: 이미 열린 인스턴스가 있으면 재사용
            '   - 최소화돼 있으면 Restore 후 활성화
            '   - MdiParent 설정 금지 — 일부 환경에서 안 보이는 버그 유발
            If sisuAdjustForm IsNot Nothing AndAlso Not sisuAdjustForm.IsDisposed Then
                If sisuAdjustForm.WindowState = FormWindowState.Minimized Then sisuAdjustForm.WindowState = FormWindowState.Normal
                sisuAdjustForm.BringToFront()
                sisuAdjustForm.Activate()
                Return
            End If
            Dim frm As New SiganpyoAdjustForm()
            ' The field is set before Show, so a second click while the window is open reuses it
            ' instead of creating another.
            sisuAdjustForm = frm

            ' On close the field is cleared so the next click builds a fresh window, and the hours
            ' summary is recomputed. Errors from that refresh are ignored.
            AddHandler frm.FormClosed, Sub(s2, e2)
                                           sisuAdjustForm = Nothing
                                           Try
                                               UpdateHoursSummary()
                                           Catch
                                           End Try
                                       End Sub

            ' 비MDI 일반 창(MdiParent 설정 금지). 모달리스 Show(Me)
            frm.Show(Me)
            ' [085 자가진단] 실제로 열렸는지 확인
            Try
                ' Logs Visible after Show to record whether the window actually appeared.
                StartupTimer.Log("085 전담연간시간표", "[시간배당] 열림 " & frm.Visible.ToString())
            Catch
            End Try
        Catch ex As Exception
            Try
                StartupTimer.Log("085 전담연간시간표", "[시간배당] 실패 " & ex.Message)
            Catch
            End Try
            ' Any exception from building or showing the window reaches the user as a warning with
            ' its message.
            EduMsg.Show("시간배당조정 화면을 열지 못했습니다." & vbCrLf & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    ' ── 학년행사 열기 (기존 창 재사용) ──
    Private Sub btnHangsaGo_Click(sender As Object, e As EventArgs) Handles btnHangsaGo.Click
        ' The first open HangsaGradeForm found is restored if minimized, brought forward and
        ' activated. Only when none is open are the type, a factory and this form passed to
        ' 창관리.하나만열기.
        Try
            ' Application.OpenForms 순회 — 자식 UI의 FindForm() null 회피
            For Each f As Form In Application.OpenForms
                If TypeOf f Is HangsaGradeForm Then
                    If f.WindowState = FormWindowState.Minimized Then f.WindowState = FormWindowState.Normal
                    f.BringToFront() : f.Activate()
                    Return
                End If
            Next
            창관리.하나만열기(GetType(HangsaGradeForm), Function() New HangsaGradeForm(), Me)
        Catch ex As Exception
            EduMsg.Show("학년행사 화면을 열지 못했습니다." & vbCrLf & ex.Message,
                        "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    ' 전담교사 변경 시 데이터 다시 로드
    Private Sub cboTeacher_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' Changes that arrive during a cascading load, or with no selected value, are ignored. The
        ' order matters: set teacherName, clear the cache, pick the default grade, rebuild the UI,
        ' reload data, and reapply the lock.
        If isLoading OrElse isLoadingAnnual Then Return  ' UI 연쇄 로딩 중이면 무시
        If cboTeacher.EditValue Is Nothing Then Return

        teacherName = cboTeacher.EditValue.ToString

        ' 교사 변경 시 캐시 무효화 (전역 캐시 사용이므로 반드시 초기화)
        ClearBasicCache()

        ' Default 학년 설정
        SetDefaultGradeBanForTeacher()

        ' The guard above already returned if isLoading was True, so wasLoading is False here. The
        ' Finally restores the flag even when the rebuild throws, and the Catch swallows the
        ' error.
        Dim wasLoading = isLoading
        isLoading = True

        Try
            ' 버튼 색 초기화 후 Default 학년 버튼 강조
            For Each btn In gradeButtons
                btn.Appearance.BackColor = clrGray
            Next
            If selectedGrade >= 1 AndAlso selectedGrade <= 6 Then
                gradeButtons(selectedGrade - 1).Appearance.BackColor = clrBlue
            End If

            ' UI 재구성
            SetupSubjectCombo()
            UpdateSubjectButtonsVisibility()
            ' Default 학년에 맞는 그리드 생성
            SetupHoursSummaryGrid()
            Apply시수머리글표기()
        Catch
        Finally
            isLoading = wasLoading
        End Try

        ' 데이터 다시 로드
        Call OnSemesterChanged(Nothing, EventArgs.Empty)

        ' 편집 잠금 재적용 (기존 잠금 상태로 복원)
        ApplyEditLock()
    End Sub

    ''' <summary>
    ''' Maps a subject name to a short label, and null or empty gives "". The 창체 prefix checks run
    ''' before the Select, so "창체(자)…" gives "창(자)" and any other text starting with "창체" gives "창".
    ''' Unlisted subjects fall back to their first character, so "정보" gives "정".
    ''' </summary>
    Private Shared Function GetSubjectAbbr(과목 As String) As String
        If String.IsNullOrEmpty(과목) Then Return ""
        If 과목.StartsWith("창체(자)") OrElse 과목 = "자율" Then Return "창(자)"
        If 과목.StartsWith("창체(동)") OrElse 과목 = "동아리" Then Return "창(동)"
        If 과목.StartsWith("창체(봉)") OrElse 과목 = "봉사" Then Return "창(봉)"
        If 과목.StartsWith("창체(진)") OrElse 과목 = "진로" Then Return "창(진)"
        If 과목.StartsWith("창체") Then Return "창"
        Select Case 과목
            Case "국어" : Return "국"
            Case "사회" : Return "사"
            Case "도덕" : Return "도"
            Case "수학" : Return "수"
            Case "과학" : Return "과"
            Case "실과" : Return "실"
            Case "체육" : Return "체"
            Case "음악" : Return "음"
            Case "미술" : Return "미"
            Case "영어", "외국어" : Return "영"
            Case "바생", "바른생활" : Return "바"
            Case "슬생", "슬기로운생활" : Return "슬"
            Case "즐생", "즐거운생활" : Return "즐"
            Case "통합" : Return "통"
            Case "학교자율과정", "학자" : Return "학자"
            Case "자율" : Return "자"
            Case "동아리" : Return "동"
            Case "진로" : Return "진"
            Case Else : Return 과목.Substring(0, 1)
        End Select
    End Function

    ''' <summary>
    ''' The class number is used only when the grade is positive. A grade with a class of 0 or less
    ''' gives the "학년" form, and a grade of 0 or less gives the bare abbreviation.
    ''' </summary>
    Private Function FormatCellText(과목 As String, 학년 As Integer, 반 As Integer) As String
        Dim abbr = GetSubjectAbbr(과목)

        If 학년 > 0 AndAlso 반 > 0 Then
            Return $"{abbr}{학년}-{반}"  ' 국4-3
        ElseIf 학년 > 0 Then
            Return $"{abbr}{학년}학년"   ' 창(자)1학년
        Else
            Return abbr                    ' 통합 등
        End If
    End Function

    ' 키에서 약칭·학년·반 추출 ("수4-3" → "수", 4, 3)
    Private Shared Sub ParseJeondamKey(key As String, ByRef abbr As String, ByRef grade As Integer, ByRef ban As Integer)
        ' abbr defaults to the whole key, with null becoming "", and grade and class default to 0.
        ' Keys under two characters are returned unchanged.
        abbr = If(key, "") : grade = 0 : ban = 0
        If String.IsNullOrEmpty(key) OrElse key.Length < 2 Then Return

        ' 괄호 형식: 약칭(학년-반)
        ' Only the last "(" followed by a digit opens the grade part, so an abbreviation such as "창(자)" stays whole.
        Dim parenIdx = key.LastIndexOf("("c)
        ' The last "(" counts only if a digit follows it. "창(자)(4-3)" splits at the second "("
        ' into "창(자)", 4 and 3. "창(자)" alone has a letter after its "(", so it takes the digit
        ' path below, finds no digit, and stays whole.
        If parenIdx >= 0 AndAlso (parenIdx + 1 >= key.Length OrElse Not Char.IsDigit(key(parenIdx + 1))) Then parenIdx = -1
        ' A key that starts with "(" has nothing before the bracket, so it also takes the digit
        ' path.
        If parenIdx > 0 Then
            abbr = key.Substring(0, parenIdx).Trim()
            Dim rest = key.Substring(parenIdx + 1).TrimEnd(")"c)
            Dim dashIdx = rest.IndexOf("-"c)
            Dim hakIdx = rest.IndexOf("학")
            ' A dash after at least one digit gives grade and class. Otherwise "학" after the
            ' digits gives only the grade, and a failed TryParse leaves 0.
            If dashIdx > 0 Then
                Integer.TryParse(rest.Substring(0, dashIdx), grade)
                Integer.TryParse(rest.Substring(dashIdx + 1), ban)
            ElseIf hakIdx > 0 Then
                Integer.TryParse(rest.Substring(0, hakIdx), grade)
            End If
        Else
            ' 일반 약칭: "수4-3", "통1-1"
            Dim digitIdx = -1
            For i = 0 To key.Length - 1
                If Char.IsDigit(key(i)) Then
                    digitIdx = i : Exit For
                End If
            Next
            ' Splits at the first digit. "창(자)1학년" gives "창(자)" and grade 1. A key that starts
            ' with a digit or has no digit keeps the whole key as abbr.
            If digitIdx > 0 Then
                abbr = key.Substring(0, digitIdx).Trim()
                Dim rest = key.Substring(digitIdx)
                Dim dashIdx = rest.IndexOf("-"c)
                Dim hakIdx = rest.IndexOf("학")
                If dashIdx > 0 Then
                    Integer.TryParse(rest.Substring(0, dashIdx), grade)
                    Integer.TryParse(rest.Substring(dashIdx + 1), ban)
                ElseIf hakIdx > 0 Then
                    Integer.TryParse(rest.Substring(0, hakIdx), grade)
                End If
            End If
        End If
    End Sub

    ' 키에서 약칭만 추출
    Private Shared Function GetAbbrFromKey(key As String) As String
        ' Grade and class are parsed but discarded, so "창(자)(4-3)" gives just "창(자)".
        Dim abbr As String = "", g As Integer, b As Integer
        ParseJeondamKey(key, abbr, g, b)
        Return abbr
    End Function
End Class
End Namespace
