' The form collects options for an automatic scheduling run: a period range, a
' two-periods-in-a-row flag, a semester and, when a grade has two or more candidates, a subject.
' The constructor fills the period combos and restores the last range and block flag from the
' registry. 학기설정 can then load per-semester candidates and target titles. Semester and subject
' changes go through 학기바뀜 and the subject radio handlers, which relabel the target and reapply the
' per-subject block default. _채우는중 mutes the event handlers while controls are filled, and
' btnOk_Click copies the choices into the public properties and saves them back.
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamAutoPlan

Namespace Forms
Partial Public Class JeondamAutoOptionForm
    Inherits DevExpress.XtraEditors.XtraForm

    Private Const REG_KEY As String = "HKEY_CURRENT_USER\Software\EasyEdu2026\전담자동짜기"
    ''' <summary>
    ''' Starts True so change events raised while the constructor or 학기설정 fill controls are ignored.
    ''' Each of them clears it when done.
    ''' </summary>
    Private _채우는중 As Boolean = True

    Public Property 고른옵션 As 짜기옵션 = 짜기옵션.기본()
    ''' <summary>
    ''' -1 means no subject row is chosen. Otherwise it holds the Tag of the checked subject radio.
    ''' </summary>
    Public Property 고른행 As Integer = -1
    Public Property 고른학기 As String = "1학기"
    Public Property 고른과목 As String = ""
    ''' <summary>
    ''' 학기설정 fills this with both the "1학기" and "2학기" keys and replaces a Nothing list with an empty
    ''' one. 학기바뀜 indexes those keys directly.
    ''' </summary>
    Private _후보 As New Dictionary(Of String, List(Of Tuple(Of String, Integer)))()
    Private _대상글 As New Dictionary(Of String, String)()
    ''' <summary>
    ''' 과목줄만들기 creates this once. Its first child is the caption label, and 과목줄채우기 reads that
    ''' label's position at Controls(0).
    ''' </summary>
    Private _pnl과목 As Panel = Nothing
    Private _시작행 As Integer = -1

    Public Sub 학기설정(시작학기 As String, 배당1 As Boolean, 배당2 As Boolean,
                    후보1 As List(Of Tuple(Of String, Integer)),
                    후보2 As List(Of Tuple(Of String, Integer)),
                    글1 As String, 글2 As String, 시작행 As Integer)
        _채우는중 = True
        Try
            _후보("1학기") = If(후보1, New List(Of Tuple(Of String, Integer)))
            _후보("2학기") = If(후보2, New List(Of Tuple(Of String, Integer)))
            _대상글("1학기") = If(글1, "") : _대상글("2학기") = If(글2, "")
            _시작행 = 시작행
            ' "모두" can only be chosen when both semesters have 배당.
            rbSem1.Enabled = 배당1 : rbSem2.Enabled = 배당2 : rbSemBoth.Enabled = 배당1 AndAlso 배당2
            If Not 배당1 Then rbSem1.Text = "1학기 (배당 없음)"
            If Not 배당2 Then rbSem2.Text = "2학기 (배당 없음)"
            Dim 학기 = If(시작학기, "1학기")
            If 학기 = "2학기" AndAlso Not 배당2 Then 학기 = "1학기"
            If 학기 = "1학기" AndAlso Not 배당1 AndAlso 배당2 Then 학기 = "2학기"
            rbSem1.Checked = (학기 = "1학기") : rbSem2.Checked = (학기 = "2학기")
            ' The subject panel is built only if none exists yet, so the 46-pixel shift in 과목줄만들기
            ' is not applied twice. It also needs a semester with at least two candidates and
            ' starts with the chosen semester's list.
            If _pnl과목 Is Nothing AndAlso (_후보("1학기").Count >= 2 OrElse _후보("2학기").Count >= 2) Then 과목줄만들기(_후보(학기), 시작행)
            ' 점검 환경변수 오버라이드 적용
            Dim 학기환경 = Environment.GetEnvironmentVariable("EASYEDU_223SEM") & ""
            ' The environment variable can force "2" or "both", but only onto a radio button that
            ' is enabled.
            If 학기환경 = "2" AndAlso rbSem2.Enabled Then rbSem2.Checked = True
            If 학기환경 = "both" AndAlso rbSemBoth.Enabled Then rbSemBoth.Checked = True
        Finally
            ' The flag is cleared even on an exception. 학기바뀜 is then called explicitly because the
            ' radio events were muted.
            _채우는중 = False
        End Try
        학기바뀜()
    End Sub

    Private Function 지금학기() As String
        ' Both-semesters wins over 2학기, and 1학기 is the fallback when nothing else is checked.
        Return If(rbSemBoth.Checked, "모두", If(rbSem2.Checked, "2학기", "1학기"))
    End Function

    Private Sub 학기바뀜()
        Dim 학기 = 지금학기()
        Dim 글 As String
        ' "모두" joins both target titles into one label text. A single semester uses its own title,
        ' or an empty string if the key is missing.
        If 학기 = "모두" Then
            글 = "1학기 " & _대상글("1학기") & "   /   2학기 " & _대상글("2학기")
        Else
            글 = If(_대상글.ContainsKey(학기), _대상글(학기), "")
        End If
        ' Blank text leaves the current label, for example the constructor's title, unchanged.
        If 글.Trim <> "" Then lblTarget.Text = 글.Trim
        Try
            ' The combined text uses a smaller 9.5 font. The label is then placed 16 px right of
            ' the title and lowered by the line-height difference so the baselines meet. For
            ' example, a 24 px title line and a 20 px target line give Top + 4.
            lblTarget.Font = New Font(lblTarget.Font.FontFamily, If(학기 = "모두", 9.5F, 11.0F), FontStyle.Bold)
            lblTarget.Left = lblTitle.Left +
             TextRenderer.MeasureText(lblTitle.Text, lblTitle.Font).Width + 16
            Dim 한줄_타 As Integer = TextRenderer.MeasureText("가", lblTitle.Font).Height
            Dim 한줄_과 As Integer = TextRenderer.MeasureText("가", lblTarget.Font).Height
            lblTarget.Top = lblTitle.Top + Math.Max(0, 한줄_타 - 한줄_과)
        Catch : End Try
        If _pnl과목 IsNot Nothing Then
            ' In "모두" mode the 1학기 candidates are listed, or the 2학기 ones if 1학기 has none.
            Dim 표시 As List(Of Tuple(Of String, Integer)) =
                If(학기 = "모두", If(_후보("1학기").Count > 0, _후보("1학기"), _후보("2학기")), _후보(학기))
            과목줄채우기(표시, _시작행)
        End If
        잇달아기본적용(If(고른과목이름() <> "", 고른과목이름(), If(학기 = "모두", _대상글("1학기"), lblTarget.Text)))
    End Sub

    Private Sub 학기라디오(sender As Object, e As EventArgs) Handles rbSem1.CheckedChanged, rbSem2.CheckedChanged, rbSemBoth.CheckedChanged
        If _채우는중 Then Exit Sub
        Dim rb = TryCast(sender, RadioButton)
        ' CheckedChanged fires on both the radio that turns off and the one that turns on.
        ' Skipping the unchecked one makes 학기바뀜 run once per switch.
        If rb IsNot Nothing AndAlso Not rb.Checked Then Exit Sub
        학기바뀜()
    End Sub

    Private Function 고른과목이름() As String
        If _pnl과목 Is Nothing Then Return ""
        For Each c As Control In _pnl과목.Controls
            Dim rb = TryCast(c, RadioButton)
            ' Returns only the core name, so "과학(4)" yields "과학".
            If rb IsNot Nothing AndAlso rb.Checked Then Return 과목핵심(rb.Text)
        Next
        Return ""
    End Function

    ' 최대교시: 최근 분석에서 제일 늦게 나온 교시 (4~8). 화면의 교시 목록 상한.
    ' 대상글: 적용하면 만들어질 글 제목(예: "다봄 도덕2(2))").
    ' 과목들: 같은 학년에 짤 과목 후보 (과목이름, 시트행) — 여러 개면 과목을 고르게 한다.
    Private ReadOnly _최대교시 As Integer
    Public Sub New(Optional 최대교시 As Integer = 8, Optional 대상글 As String = "",
                   Optional 과목들 As List(Of Tuple(Of String, Integer)) = Nothing, Optional 시작행 As Integer = -1)
        InitializeComponent()
        ' The value is clamped to 4..8, so 10 becomes 8 and 2 becomes 4.
        _최대교시 = Math.Max(4, Math.Min(8, 최대교시))
        lblTarget.Text = If(대상글, "").Trim()
        If 과목들 IsNot Nothing AndAlso 과목들.Count >= 2 Then 과목줄만들기(과목들, 시작행)
        ' 제목 옆에 대상 글을 붙인다.
        Try
            lblTarget.Left = lblTitle.Left +
             TextRenderer.MeasureText(lblTitle.Text, lblTitle.Font).Width + 16
            Dim 한줄_타 As Integer = TextRenderer.MeasureText("가", lblTitle.Font).Height
            Dim 한줄_과 As Integer = TextRenderer.MeasureText("가", lblTarget.Font).Height
            lblTarget.Top = lblTitle.Top + Math.Max(0, 한줄_타 - 한줄_과)
        Catch : End Try
        콤보채우기()
        지난값불러오기()
        _채우는중 = False         ' 초기화 끝 (이벤트로 부적합 덮어쓰기 방지)
        힌트다시쓰기()
        ' 점검: 창이 뜨면 잠시 뒤 화면을 PNG로 저장하고 닫기
        If Environment.GetEnvironmentVariable("EASYEDU_223CAP") = "1" Then
            ' When the variable is "1", 1.2 seconds after showing the form draws itself into
            ' opt223.png in the startup folder. It then closes with Cancel, and capture errors are
            ' ignored.
            AddHandler Me.Shown, Sub()
                                     Dim t As New Timer With {.Interval = 1200}
                                     AddHandler t.Tick, Sub()
                                                            t.Stop()
                                                            ' 점검용: 팝업을 PNG로 저장 후 닫기
                                                            Try
                                                                Using bmp As New Bitmap(Me.Width, Me.Height)
                                                                    Me.DrawToBitmap(bmp, New Rectangle(0, 0, Me.Width, Me.Height))
                                                                    bmp.Save(System.IO.Path.Combine(Application.StartupPath, "opt223.png"), System.Drawing.Imaging.ImageFormat.Png)
                                                                End Using
                                                            Catch : End Try
                                                            Me.DialogResult = DialogResult.Cancel
                                                            Me.Close()
                                                        End Sub
                                     t.Start()
                                 End Sub
        End If
        ' 점검: [적용] 자동실행(현재 설정으로 팝업을 대신 확인 처리)
        If Environment.GetEnvironmentVariable("EASYEDU_223AUTOOK") = "1" Then
            ' When the variable is "1", the OK handler runs 0.4 seconds after showing, exactly as
            ' if clicked.
            AddHandler Me.Shown, Sub()
                                     Dim t As New Timer With {.Interval = 400}
                                     AddHandler t.Tick, Sub()
                                                            t.Stop()
                                                            btnOk_Click(Nothing, EventArgs.Empty)
                                                        End Sub
                                     t.Start()
                                 End Sub
        End If
    End Sub

    Private Sub 콤보채우기()
        cboFrom.Items.Clear() : cboTo.Items.Clear()
        For i As Integer = 1 To _최대교시
            cboFrom.Items.Add(i & "교시") : cboTo.Items.Add(i & "교시")
        Next
        cboFrom.SelectedIndex = 0
        ' The default end is 5교시 (index 4). When _최대교시 is 4 it becomes index 3, the last item.
        cboTo.SelectedIndex = Math.Min(4, _최대교시 - 1)
        chkBlock.Checked = True
    End Sub

    ' "과학(4)" -> "과학", "실과·정보과" -> "실과"
    Private Shared Function 과목핵심(t As String) As String
        Dim s = (If(t, "")).Trim()
        ' The text is cut at the first "(", then "·", then space, each only if found after
        ' position 0. A separator at index 0 is therefore kept.
        For Each ch In {"("c, "·"c, " "c}
            Dim i = s.IndexOf(ch)
            If i > 0 Then s = s.Substring(0, i)
        Next
        Return s.Trim()
    End Function

    ' 과학·실과는 기본으로 두 시간 연속, 나머지는 끈다
    Private Shared Function 블록기본(과목글 As String) As Boolean
        Dim 핵 = 과목핵심(과목글)
        Return 핵 = "과학" OrElse 핵 = "실과"
    End Function

    ' 선택한 과목이 바뀔 때마다 '지난번에 고른 값'을 다시 불러와/적용 (편의)
    Private Sub 잇달아기본적용(과목글 As String)
        Try
            Dim v = My.Computer.Registry.GetValue(REG_KEY, "두시간잇달아_" & 과목핵심(과목글), Nothing)
            ' The registry holds 0 or 1 per core subject name. A missing value uses 블록기본, and a
            ' value CInt rejects falls into the Catch with the same default.
            chkBlock.Checked = If(v Is Nothing, 블록기본(과목글), CInt(v) <> 0)
        Catch
            chkBlock.Checked = 블록기본(과목글)
        End Try
    End Sub

    Private Sub 지난값불러오기()
        Try
            ' The defaults are 1 and 5. A stored value above _최대교시, such as 7 when the limit is 6,
            ' is skipped and the 콤보채우기 selection stays.
            Dim f = CInt(If(My.Computer.Registry.GetValue(REG_KEY, "시작교시", 1), 1))
            Dim t = CInt(If(My.Computer.Registry.GetValue(REG_KEY, "끝교시", 5), 5))
            If f >= 1 AndAlso f <= _최대교시 Then cboFrom.SelectedIndex = f - 1
            If t >= 1 AndAlso t <= _최대교시 Then cboTo.SelectedIndex = t - 1
        Catch : End Try
        잇달아기본적용(lblTarget.Text)
    End Sub

    Private Sub 지난값저장()
        Try
            My.Computer.Registry.SetValue(REG_KEY, "시작교시", 고른옵션.시작교시)
            My.Computer.Registry.SetValue(REG_KEY, "끝교시", 고른옵션.끝교시)
            ' The value name is built by the same rule as the lookup in 잇달아기본적용, so the next
            ' opening reads this flag back for the same subject.
            My.Computer.Registry.SetValue(REG_KEY, "두시간잇달아_" & 과목핵심(If(고른과목 <> "", 고른과목, If(고른학기 = "모두", _대상글("1학기"), lblTarget.Text))), If(고른옵션.두시간잇달아, 1, 0))
        Catch : End Try
    End Sub

    Private Sub 과목줄만들기(과목들 As List(Of Tuple(Of String, Integer)), 시작행 As Integer)
        Try
            For Each c As Control In Me.Controls
                ' Every undocked control moves down 46 px and the form grows by 46, so the new
                ' top-docked panel does not cover them.
                If c.Dock = DockStyle.None Then c.Top += 46
            Next
            Me.Height += 46
            Dim pnl As New Panel With {.Dock = DockStyle.Top, .Height = 46,
                                       .BackColor = Color.FromArgb(236, 243, 250)}
            Dim cap As New Label With {.Text = "과목선택", .AutoSize = True,
                                       .Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold),
                                       .ForeColor = Color.FromArgb(38, 74, 116),
                                       .Location = New Point(24, 13)}
            pnl.Controls.Add(cap)
            _pnl과목 = pnl
            Me.Controls.Add(pnl) : pnl.BringToFront()
            과목줄채우기(과목들, 시작행)
        Catch : End Try
    End Sub

    Private Sub 과목줄채우기(과목들 As List(Of Tuple(Of String, Integer)), 시작행 As Integer)
        Try
            Dim pnl = _pnl과목
            If pnl Is Nothing Then Exit Sub
            ' Old radios are removed from the back so that removal does not shift indexes still to
            ' be visited. The caption label stays at index 0.
            For i As Integer = pnl.Controls.Count - 1 To 0 Step -1
                If TypeOf pnl.Controls(i) Is RadioButton Then pnl.Controls.RemoveAt(i)
            Next
            Dim cap As Control = pnl.Controls(0)
            Dim 다음x As Integer = cap.Right + 28
            고른행 = -1
            Dim 첫것 As Boolean = True
            For Each kv In 과목들
                Dim rb As New RadioButton()
                rb.Text = kv.Item1
                rb.Tag = kv.Item2
                rb.AutoSize = True
                rb.Font = New Font("맑은 고딕", 10.5F)
                rb.Location = New Point(다음x, 10)
                rb.Checked = (kv.Item2 = 시작행)
                If rb.Checked Then
                    고른행 = kv.Item2
                    첫것 = False
                End If
                ' Checking a radio stores its row and relabels the target outside "모두" mode. It
                ' then reapplies the block default for that subject.
                AddHandler rb.CheckedChanged, Sub(sn, ev)
                                                  Dim r As RadioButton = DirectCast(sn, RadioButton)
                                                  If r.Checked Then
                                                      고른행 = CInt(r.Tag)
                                                      ' 학기가 '모두'일 때는 두 학기 글 제목을 그대로 두고, 아닐 때만 바꾼다.
                                                      If 지금학기() <> "모두" Then
                                                          lblTarget.Text = r.Text
                                                      End If
                                                      잇달아기본적용(r.Text)
                                                  End If
                                              End Sub
                pnl.Controls.Add(rb)
                다음x += TextRenderer.MeasureText(rb.Text, rb.Font).Width + 36
            Next
            If 첫것 Then
                For Each c As Control In pnl.Controls
                    Dim rb = TryCast(c, RadioButton)
                    If rb IsNot Nothing Then rb.Checked = True : 고른행 = CInt(rb.Tag) : Exit For
                Next
            End If
        Catch : End Try
    End Sub

    Private Function 고른수(cbo As ComboBox) As Integer
        ' A SelectedIndex of -1, meaning no selection, gives 1, so the result is never below 1.
        Return Math.Max(1, cbo.SelectedIndex + 1)
    End Function

    Private Sub 값바뀜(sender As Object, e As EventArgs) Handles cboFrom.SelectedIndexChanged, cboTo.SelectedIndexChanged, chkBlock.CheckedChanged
        If _채우는중 Then Exit Sub
        힌트다시쓰기()
    End Sub

    Private Sub 힌트다시쓰기()
        Try
            ' 전국 전담 수업 시간대 분포(교시별 %: 1,2,3,4,5,6,7,8).
            Dim 분포 As Double() = {21, 23.4, 23.3, 21.8, 8.8, 1.6, 0, 0}
            Dim 시작 = 고른수(cboFrom)
            Dim 끝 = 고른수(cboTo)
            ' An end period before the start disables OK until the range is valid again.
            If 끝 < 시작 Then
                lblTimeHint.Text = "🔴 끝 교시가 시작보다 앞섭니다. 다시 골라 주세요."
                lblTimeHint.ForeColor = Color.FromArgb(192, 57, 43)
                btnOk.Enabled = False
                Exit Sub
            End If
            btnOk.Enabled = True
            Dim 합 As Double = 0
            ' The loop adds the shares from the start to the end period. For example, periods 1 to
            ' 5 give 21+23.4+23.3+21.8+8.8 = 98.3%. Math.Min keeps the index within the eight
            ' entries.
            For t As Integer = 시작 To Math.Min(끝, 8)
                합 += 분포(t - 1)
            Next
            lblTimeHint.Text = String.Format("전국 전담 수업의 {0}%가 이 사이에 있습니다.", Math.Round(합, 1))
            lblTimeHint.ForeColor = Color.FromArgb(110, 120, 132)
        Catch : End Try
    End Sub

    ''' <summary>
    ''' The properties are set before 지난값저장 because it reads 고른옵션 and 고른과목. 고른학기 follows the same
    ''' rule as 지금학기.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        고른옵션 = New 짜기옵션() With {
            .시작교시 = 고른수(cboFrom),
            .끝교시 = 고른수(cboTo),
            .두시간잇달아 = chkBlock.Checked,
            .연간맞춤 = True}
        고른학기 = If(rbSemBoth.Checked, "모두", If(rbSem2.Checked, "2학기", "1학기"))
        고른과목 = 고른과목이름()
        지난값저장()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
End Namespace
