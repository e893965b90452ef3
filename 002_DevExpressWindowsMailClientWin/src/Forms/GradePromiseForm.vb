' Edits the per-grade basic settings for grades 1 to 6: split or integrated mode, three hour
' counts, five per-day period counts and the maximum period. On load, rows get defaults and each
' grade's total is read from the local database. A background thread then fetches server values
' and hands them back to the UI thread, which fills the rows and records them in _처음값 as the
' baseline. Saving compares each editable row with that baseline and sends only the changed keys.
' _불러오는중 is set around every bulk write so value-change handlers skip the refresh, and each writer
' calls 창체합보이기 once when it finishes.
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
    ''' <summary>
    ''' 학년별 기본설정 창 (교시제, 자율자치·동아리·진로 시수, 요일별 교시, 최대교시)
    ''' </summary>
    Partial Public Class GradePromiseForm
        Inherits EduXtraForm

        ''' <summary>
        ''' Baseline per grade, indexed 1 to 6 (index 0 unused). It is set by the default fill, the
        ''' server fill and each save, and btnSave_Click compares the current row with it.
        ''' </summary>
        Private _처음값(6) As Dictionary(Of String, String)
        ''' <summary>
        ''' While True, 값바뀜 returns at once, so bulk writes do not redraw the sums after every
        ''' single control change.
        ''' </summary>
        Private _불러오는중 As Boolean = False
        ''' <summary>
        ''' Filled by 창체총량읽기. Only a positive total is kept, and every other case stays -1.
        ''' </summary>
        Private _창체총량(6) As Integer ' 1~6 학년별 시간배당 표의 창체 총량 (없으면 -1)
        ''' <summary>
        ''' Set only when the mismatch list is non-empty, so a grade set with nothing to report does
        ''' not use up the single question.
        ''' </summary>
        Private _어긋남물음함 As Boolean = False ' 어긋난 학년 알림을 이미 띄웠는지 (한 번만 물음)
        ''' <summary>
        ''' Filled in 받은것붓기 from the server detail text, trimmed, and empty when none came back.
        ''' lblWho_Click shows these; saves made in this session do not update them.
        ''' </summary>
        Private _저장이력(6) As String ' 학년별 최종 저장 기록 (1~6)

        Private Const 배율 As Double = 1.0
        ''' <summary>
        ''' Scales a design pixel value by 배율 and rounds it with CInt. With 1.0, S(24) is 24.
        ''' </summary>
        Private Shared Function S(n As Integer) As Integer
            Return CInt(n * 배율)
        End Function

        Private ReadOnly F12 As New Font("맑은 고딕", 12)
        Private ReadOnly F12B As New Font("맑은 고딕", 12, FontStyle.Bold)
        Private ReadOnly F105 As New Font("맑은 고딕", 10.5)
        Private ReadOnly F105B As New Font("맑은 고딕", 10.5, FontStyle.Bold)
        Private ReadOnly C흐린 As Color = Color.FromArgb(110, 125, 145)
        Private ReadOnly C머리 As Color = Color.FromArgb(70, 90, 115)

        ' 행 한 줄 높이와 첫 줄 위치
        Private Const 줄높이0 As Integer = 34
        Private Const 첫줄Y0 As Integer = 124

        ' 이 창이 다루는 설정키
        Private ReadOnly Property 다루는키들 As List(Of String)
            Get
                ' Builds a new ten-key list on each call: the five fixed keys, then the five day
                ' keys from GradeAgreement.교시키(0..4). 통계키들 returns this list.
                Dim 키s As New List(Of String) From {"창체분리", "자시수", "동시수", "진시수", "최대교시"}
                For i = 0 To 4
                    키s.Add(GradeAgreement.교시키(i))
                Next
                Return 키s
            End Get
        End Property

        Public Sub New()
            InitializeComponent()
        End Sub

        ' 열 머리 문구
        Private Function 머리라벨(글 As String, 중앙X As Integer, y As Integer) As Label
            ' Centres the label on 중앙X by moving it left by half the measured text width. For
            ' example, text 40 pixels wide at 중앙X 200 starts at x 180. Both coordinates pass
            ' through S.
            Dim l As New Label
            l.AutoSize = True : l.Font = F105 : l.ForeColor = C머리 : l.Text = 글
            Dim w As Integer = TextRenderer.MeasureText(글, F105).Width
            l.Location = New Point(S(중앙X) - CInt(w / 2), S(y))
            Return l
        End Function
        Private Function 학년라벨(g As Integer, x As Integer, y As Integer) As Label
            Dim l As New Label
            l.AutoSize = True : l.Font = F12 : l.Text = g & "학년"
            ' Only x and the 4-pixel offset are scaled, so the caller must pass y already scaled.
            l.Location = New Point(S(x), y + S(4))
            Return l
        End Function

        ' 숫자칸을 같은 모양으로 만든다
        Private Function 숫자칸(x As Integer, y As Integer, w As Integer, 최대 As Integer) As NumericUpDown
            Dim n As New NumericUpDown
            ' As in 학년라벨, y is used unscaled. Minimum stays at the control default, and 숫자넣기
            ' relies on that range when it writes values.
            n.Font = F12 : n.Location = New Point(S(x), y) : n.Size = New Size(S(w), S(30))
            n.Maximum = 최대 : n.TextAlign = HorizontalAlignment.Center
            Return n
        End Function

        Protected Overrides Sub OnShown(e As EventArgs)
            MyBase.OnShown(e)
            ' With EASYEDU_FITCAP=1, the fit handler is queued with BeginInvoke, so it runs after
            ' OnShown and the resize below have finished.
            If Environment.GetEnvironmentVariable("EASYEDU_FITCAP") = "1" Then
                BeginInvoke(New Action(Sub() btnFitChangche_Click(btnFitChangche, EventArgs.Empty)))
            End If
            ' A failure while resizing is swallowed, so the form still opens at its designer size.
            Try : 크기맞추기() : Catch : End Try
        End Sub

        ''' <summary>
        ''' 컨트롤이 모두 들어가게 창 크기를 맞추고, 작업 영역 밖으로 나가지 않게 한다
        ''' </summary>
        Private Sub 크기맞추기()
            ' 매리가 collects the largest Right and 좌우가 the largest Bottom among the form's undocked
            ' direct children. Docked controls are skipped because they stretch to the form.
            Dim 매리가 = 0, 좌우가 = 0
            For Each c As Control In Me.Controls
                If c.Dock <> DockStyle.None Then Continue For
                매리가 = Math.Max(매리가, c.Right)
                좌우가 = Math.Max(좌우가, c.Bottom)
            Next
            ' An extent under 100 means the layout is not ready yet, so the form keeps its current
            ' size.
            If 매리가 < 100 OrElse 좌우가 < 100 Then Return
            Dim 모두넓이 As Integer = 매리가 + S(24)
            Dim 모두높이 As Integer = 좌우가 + S(16)
            ' AutoScroll keeps controls reachable when the clamping below makes the client area
            ' smaller than the content.
            Me.AutoScroll = True
            Me.ClientSize = New Size(모두넓이, 모두높이)
            Dim 연 = Screen.FromControl(Me).WorkingArea
            If Me.Height > 연.Height Then Me.Height = 연.Height
            If Me.Width > 연.Width Then Me.Width = 연.Width
            ' After clamping the size, the form is shifted back inside the work area. For example,
            ' with a 1920-wide area, a 1000-wide form at Left 1200 has Right 2200, so Left becomes
            ' 920.
            If Me.Right > 연.Right Then Me.Left = Math.Max(연.Left, 연.Right - Me.Width)
            If Me.Bottom > 연.Bottom Then Me.Top = Math.Max(연.Top, 연.Bottom - Me.Height)
            If Me.Left < 연.Left Then Me.Left = 연.Left
            If Me.Top < 연.Top Then Me.Top = 연.Top
        End Sub

        ' 닫을 때 창 크기를 레지스트리에 남긴다
        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            Try
                ' Registry write errors are ignored so that closing is never blocked.
                Microsoft.Win32.Registry.SetValue(EasyEduColors.REG_KEY, "117_Width", Me.Width)
                Microsoft.Win32.Registry.SetValue(EasyEduColors.REG_KEY, "117_Height", Me.Height)
            Catch
            End Try
            MyBase.OnFormClosing(e)
        End Sub

        ''' <summary>
        ''' Order matters here. Totals are read before the default fill so 창체합보이기 has totals to
        ''' compare against. Handlers are attached before the fill, but _불러오는중 silences them. The
        ''' server fill returns immediately and its result is applied later on the UI thread.
        ''' </summary>
        Private Sub GradePromiseForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            headerLabel.Text = "기본설정"
            창체총량읽기()
            숫자바뀜지켜보기()
            먼저기본값으로()
            창체합보이기()
            lblWho.Text = "전학년 설정을 불러오는 중입니다…"
            서버에서읽어채우기()
            편집권한적용()
        End Sub

        ' 교무연구가 아니면 자기 학년만 고칠 수 있게
        Private Sub 편집권한적용()
            ' 교무 stays False if the role check throws. Other users get only row 내학년-1 enabled. For
            ' example, gHaknyun 3 enables index 2, and a grade outside 1 to 6 leaves every row
            ' disabled.
            Dim 교무 As Boolean = False
            Try : 교무 = AppSettings.Is교무연구() : Catch : End Try
            Dim 내학년 As Integer = AppSettings.gHaknyun
            For i As Integer = 0 To 5
                Dim 편집가능 As Boolean = (교무 OrElse i = 내학년 - 1)
                Try
                    numJa(i).Enabled = 편집가능
                    numDong(i).Enabled = 편집가능
                    numJin(i).Enabled = 편집가능
                    rdoSplit(i).Enabled = 편집가능
                    rdoTong(i).Enabled = 편집가능
                    numMaxP(i).Enabled = 편집가능
                    For d As Integer = 0 To 4
                        numDay(i, d).Enabled = 편집가능
                    Next
                Catch : End Try
            Next
        End Sub

        ' 시간배당 표의 창체 총량 읽기 (없으면 -1)
        Private Sub 창체총량읽기()
            ' Every grade starts at -1. The current year's adjustment table is parsed, and element
            ' 2 of its "창체" entry is used as the total. A missing entry, a value of zero or less,
            ' or any exception leaves -1.
            For g As Integer = 1 To 6
                _창체총량(g) = -1
                Try
                    Dim dt = EasyEduDb.Get시수조정(g, AppSettings.gYear.ToString())
                    Dim 표 = Sisubaedang.SisuVerify.표풀기(dt)
                    If 표.ContainsKey("창체") Then
                        Dim 총량 As Integer = 표("창체")(2)
                        If 총량 > 0 Then _창체총량(g) = 총량
                    End If
                Catch : End Try
            Next
        End Sub

        ' 자율자치·동아리·진로 값이나 교시제가 바뀌면 합을 다시 보인다
        Private Sub 숫자바뀜지켜보기()
            ' The same handler serves all four controls of each row. Only rdoSplit is hooked;
            ' 한줄채우기 sets both radios together, so rdoSplit's CheckedChanged also covers a mode
            ' change made there.
            For i As Integer = 0 To 5
                AddHandler numJa(i).ValueChanged, AddressOf 값바뀜
                AddHandler numDong(i).ValueChanged, AddressOf 값바뀜
                AddHandler numJin(i).ValueChanged, AddressOf 값바뀜
                AddHandler rdoSplit(i).CheckedChanged, AddressOf 값바뀜
            Next
        End Sub
        Private Sub 값바뀜(sender As Object, e As EventArgs)
            If _불러오는중 Then Return
            창체합보이기()
        End Sub

        ' 창체 총량과 다른 학년이 있으면 한 번 물어본다
        Private Sub 어긋난학년알림()
            ' Compares only split grades that have a positive total, and lists each mismatch as
            ' grade, sum→total. For example, a sum of 30 against 34 gives "2학년 30→34".
            If _어긋남물음함 Then Return ' 한 번만
            If Environment.GetEnvironmentVariable("EASYEDU_YAKSOKFIT") = "1" Then Return ' 자가검증 중에는 묻지 않는다
            Dim 어긋남 As New List(Of String)
            For i As Integer = 0 To 5
                If Not rdoSplit(i).Checked Then Continue For
                Dim 총량 As Integer = _창체총량(i + 1)
                If 총량 <= 0 Then Continue For
                Dim 합 As Integer = CInt(numJa(i).Value) + CInt(numDong(i).Value) + CInt(numJin(i).Value)
                If 합 <> 총량 Then 어긋남.Add($"{i + 1}학년 {합}→{총량}")
            Next
            If 어긋남.Count = 0 Then Return
            ' The flag is set before the question is shown, so declining is also final. Answering
            ' Yes adjusts the boxes but saves nothing, and the result tuple is ignored.
            _어긋남물음함 = True
            Dim msg As String = "창체 영역별 시수(자율자치+동아리+진로) 합이 시간배당의 창체 총량과 다른 학년이 있습니다:" & Environment.NewLine &
                String.Join(", ", 어긋남) & Environment.NewLine & Environment.NewLine &
                "총량에 맞춰 자율자치를 조정할까요? (조정만 하고 저장은 직접 누르시면 됩니다)"
            If EduMsg.Show(Me, msg, "기본설정", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                총량에맞추기()
            End If
        End Sub

        ' 학년별 창체 합을 총량과 비교해 보인다
        Private Sub 창체합보이기()
            ' There are four cases: integrated, no total, equal, or off by 차. For example, a sum
            ' of 30 against 34 gives 차 4, shown in blue as "4 부족". A sum of 36 gives -2, shown in
            ' red as "2 넘침".
            Dim 초록 As Color = Color.FromArgb(20, 120, 70)
            Dim 빨강 As Color = Color.Red
            Dim pl As Color = Color.Blue
            Dim 호 As Color = Color.FromArgb(110, 125, 145)
            For i As Integer = 0 To 5
                Dim 합 As Integer = CInt(numJa(i).Value) + CInt(numDong(i).Value) + CInt(numJin(i).Value)
                Dim 총량 As Integer = _창체총량(i + 1)
                If Not rdoSplit(i).Checked Then
                    lblSum(i).ForeColor = 호
                    lblSum(i).Text = If(총량 > 0, $"통합(창) {총량}시간", "통합(창)")
                ElseIf 총량 <= 0 Then
                    lblSum(i).ForeColor = 호
                    lblSum(i).Text = $"{합}   (총량 미정)"
                ElseIf 합 = 총량 Then
                    lblSum(i).ForeColor = 초록
                    lblSum(i).Text = $"{합} = {총량}  ✔"
                Else
                    Dim 차 As Integer = 총량 - 합
                    lblSum(i).ForeColor = If(차 > 0, pl, 빨강)
                    lblSum(i).Text = $"{합} / {총량}  ({Math.Abs(차)} {If(차 > 0, "부족", "넘침")})"
                End If
            Next
        End Sub

        ''' <summary>
        ''' 분리 학년의 자율자치를 조정해 창체 총량에 맞춘다.
        ''' 돌려주는 값: 맞춘 학년, 총량 없는 학년, 통합 학년, 범위를 벗어나 못 맞춘 학년
        ''' </summary>
        Private Function 총량에맞추기() As Tuple(Of List(Of String), List(Of String), List(Of String), List(Of String))
            ' Only 자율자치 changes; it moves by the difference. For example, 자 10, 동 16, 진 4 sum to
            ' 30, so with a total of 34 자 becomes 14. If the new value is below zero or above
            ' numJa's Maximum, the grade goes into 못함 and is left unchanged. A grade that already
            ' matches appears in none of the four lists.
            Dim 푼놈들 As New List(Of String)
            Dim 총량없음 As New List(Of String)
            Dim 통합놈들 As New List(Of String)
            Dim 못함 As New List(Of String)
            _불러오는중 = True
            For i As Integer = 0 To 5
                If Not rdoSplit(i).Checked Then 통합놈들.Add($"{i + 1}학년") : Continue For ' 통합 학년은 대상 아님
                Dim 총량 As Integer = _창체총량(i + 1)
                If 총량 <= 0 Then 총량없음.Add($"{i + 1}학년") : Continue For
                Dim 합 As Integer = CInt(numJa(i).Value) + CInt(numDong(i).Value) + CInt(numJin(i).Value)
                If 합 = 총량 Then Continue For
                Dim 자 As Integer = CInt(numJa(i).Value) + (총량 - 합)
                If 자 < 0 OrElse 자 > CInt(numJa(i).Maximum) Then
                    못함.Add($"{i + 1}학년")
                Else
                    numJa(i).Value = 자
                    푼놈들.Add($"{i + 1}학년")
                End If
            Next
            _불러오는중 = False
            창체합보이기()
            Return Tuple.Create(푼놈들, 총량없음, 통합놈들, 못함)
        End Function

        ' [창체 영역별 시수 맞추기] — 맞춘 값을 넣고 묻는다:
        '  [예] 그대로 / [아니요] 다른 안 보기 / [취소] 전부 되돌린다
        Private Sub btnFitChangche_Click(sender As Object, e As EventArgs) Handles btnFitChangche.Click
            Try
                ' Snapshot of every row before any proposal is applied, used by Cancel to restore
                ' them.
                Dim 처음값(5) As Tuple(Of Decimal, Decimal, Decimal) ' (자, 동, 진)
                For i As Integer = 0 To 5
                    처음값(i) = Tuple.Create(numJa(i).Value, numDong(i).Value, numJin(i).Value)
                Next
                ' 안마다 (동아리, 진로) — -1이면 처음 값 그대로
                Dim 줄들 = New Integer()() {
                    New Integer() {-1, -1}, New Integer() {16, 4}, New Integer() {16, 5}, New Integer() {17, 5}, New Integer() {18, 4}, New Integer() {20, 5}}
                ' k goes up on each No, and k Mod 6 wraps back to the first proposal after the
                ' sixth. The loop ends only on Yes or Cancel.
                Dim k As Integer = 0
                Do
                    Dim 줄 = 줄들(k Mod 줄들.Length)
                    _불러오는중 = True
                    For i As Integer = 0 To 5
                        If Not rdoSplit(i).Checked Then Continue For
                        Dim 총량 As Integer = _창체총량(i + 1)
                        If 총량 <= 0 Then Continue For
                        ' A -1 entry keeps the snapshot value. For example, a total of 34 with
                        ' proposal {16, 4} gives 동 16, 진 4 and 자 14. A grade where 동 plus 진 is at
                        ' least the total is skipped and keeps what it currently holds, which may
                        ' be an earlier proposal.
                        Dim 선동 As Integer = If(줄(0) < 0, CInt(처음값(i).Item2), 줄(0))
                        Dim 선진 As Integer = If(줄(1) < 0, CInt(처음값(i).Item3), 줄(1))
                        If 선동 + 선진 >= 총량 Then Continue For
                        numDong(i).Value = 선동
                        numJin(i).Value = 선진
                        ' A value outside a box's range throws and goes to the Catch below. Rows
                        ' already written stay as they are.
                        numJa(i).Value = 총량 - 선동 - 선진
                    Next
                    _불러오는중 = False
                    창체합보이기()
                    ' 물음창 자리 — 폼 오른쪽에 자리가 있으면 옆, 없으면 폼 아래쪽
                    Dim 창가리 As Point
                    Try
                        Dim 연 = Screen.FromControl(Me).WorkingArea
                        ' The question box goes beside the form if 460 pixels are free to its
                        ' right. Otherwise it goes near the form's bottom, with Y capped at 220
                        ' above the work area bottom.
                        If Me.Right + 460 <= 연.Right Then
                            창가리 = New Point(Me.Right + 12, Me.Top + 120)
                        Else
                            창가리 = New Point(Me.Left + 40, Math.Min(Me.Bottom - 8, 연.Bottom - 220))
                        End If
                    Catch
                        창가리 = New Point(Me.Right + 12, Me.Top + 120)
                    End Try
                    ' 시험용 기록 — EASYEDU_FITCAP=1 일 때만
                    If Environment.GetEnvironmentVariable("EASYEDU_FITCAP") = "1" Then
                        Try
                            System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "fitdlg.log"),
                                "폼=" & Me.Bounds.ToString() & " 창자리=" & 창가리.ToString() & " 판정=" & If(Not (창가리.X < Me.Right AndAlso 창가리.Y < Me.Bottom - 8), "옆/아래 OK", "표 위 FAIL"), System.Text.Encoding.UTF8)
                        Catch
                        End Try
                    End If
                    Dim 답 = EduMsg.ShowAt(Me, 창가리, "맞춘 값을 넣었습니다. 이대로 둘까요?" & vbLf & "[아니요]는 다른 안을 보여 줍니다.",
                        "창체 영역별 시수 맞추기", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    If 답 = DialogResult.No Then
                        k += 1
                        Continue Do
                    End If
                    ' Cancel restores all six rows from the snapshot; integrated rows were never
                    ' changed, so they come back as they were. Yes keeps the proposal, and neither
                    ' answer saves.
                    If 답 = DialogResult.Cancel Then
                        _불러오는중 = True
                        For i As Integer = 0 To 5
                            numJa(i).Value = 처음값(i).Item1
                            numDong(i).Value = 처음값(i).Item2
                            numJin(i).Value = 처음값(i).Item3
                        Next
                        _불러오는중 = False
                        창체합보이기()
                    End If
                    Exit Do
                Loop
            Catch ex As Exception
                ' The flag is cleared here, because an exception can leave it set inside the loop,
                ' and later edits would then never refresh.
                _불러오는중 = False
                EduMsg.Show(Me, "맞추는 중 문제가 생겼습니다: " & ex.Message, "창체 영역별 시수 맞추기")
            End Try
        End Sub

        ' 자가검증 — EASYEDU_YAKSOKFIT = 1 또는 2 일 때만 돈다 (2는 분기 시험)
        Private Sub 자가검증()
            ' Runs after the server fill and writes yaksokfit.log in the startup folder as UTF-8
            ' with a byte-order mark. In mode 2 the last line tests how the adjustment sorts
            ' grades into its lists; otherwise it tests the final sums.
            Try
                Dim verify = If(Environment.GetEnvironmentVariable("EASYEDU_YAKSOKFIT"), "")
                If verify <> "1" AndAlso verify <> "2" Then Return
                Dim sb As New System.Text.StringBuilder()
                sb.AppendLine("=== 117 창체 총량 맞추기 자가검증 === " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
                sb.AppendLine("연도=" & AppSettings.gYear & "  학교=" & AppSettings.gSchool)
                If verify = "2" Then
                    _불러오는중 = True
                    ' The indexes mix bases. rdoTong(0) is grade 1, _창체총량(2) is grade 2 because
                    ' that array starts at 1, and numDong(2) is grade 3.
                    rdoTong(0).Checked = True : _창체총량(2) = -1 : numDong(2).Value = 200 ' 1학년 통합, 2학년 총량 없음, 3학년 총량 초과
                    _불러오는중 = False
                    창체합보이기()
                    sb.AppendLine("[되잡기 시험] 1학년 통합 · 2학년 총량없음 · 3학년 동아리 200(총량 초과)")
                End If
                sb.AppendLine("[맞추기 전]")
                For i As Integer = 0 To 5
                    sb.AppendLine($"  {i + 1}학년  자{CInt(numJa(i).Value)} 동{CInt(numDong(i).Value)} 진{CInt(numJin(i).Value)}" & $"  합 {CInt(numJa(i).Value) + CInt(numDong(i).Value) + CInt(numJin(i).Value)}" & $"  총량 {If(_창체총량(i + 1) > 0, _창체총량(i + 1).ToString(), "없음")}  화면「{lblSum(i).Text}」")
                Next
                Dim r = 총량에맞추기()
                sb.AppendLine("[맞춘 뒤]")
                Dim 전부OK As Boolean = True
                For i As Integer = 0 To 5
                    Dim 합 As Integer = CInt(numJa(i).Value) + CInt(numDong(i).Value) + CInt(numJin(i).Value)
                    Dim 총 As Integer = _창체총량(i + 1)
                    ' A row passes when it is not split, has no total, or its sum equals its
                    ' total.
                    Dim OK As Boolean = Not (총 > 0 AndAlso rdoSplit(i).Checked) OrElse 합 = 총
                    If Not OK Then 전부OK = False
                    sb.AppendLine($"  {i + 1}학년  자{CInt(numJa(i).Value)} 동{CInt(numDong(i).Value)} 진{CInt(numJin(i).Value)}" & $"  합 {합}  총량 {If(총 > 0, 총.ToString(), "없음")}  {If(OK, "[OK]", "[FAIL]")}  화면「{lblSum(i).Text}」")
                Next
                sb.AppendLine($"맞춘 학년: {String.Join(" · ", r.Item1)}  / 총량없음: {String.Join(" · ", r.Item2)}" &
                              $"  / 통합: {String.Join(" · ", r.Item3)}  / 못함: {String.Join(" · ", r.Item4)}")
                If verify = "2" Then
                    ' Passes only if grades 1, 2 and 3 land in the integrated, no-total and failed
                    ' lists, and exactly three grades were adjusted.
                    Dim 분기OK As Boolean = r.Item3.Contains("1학년") AndAlso r.Item2.Contains("2학년") AndAlso r.Item4.Contains("3학년") AndAlso r.Item1.Count = 3
                    sb.AppendLine("RESULT: " & If(분기OK, "PASS (어긋낸 셋을 다 가려냈고 나머지 셋은 맞췄다)", "FAIL (되잡기 기대와 다르다)"))
                Else
                    sb.AppendLine("RESULT: " & If(전부OK, "PASS", "FAIL"))
                End If
                System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "yaksokfit.log"), sb.ToString(), New System.Text.UTF8Encoding(True))
            Catch ex As Exception
                Try
                    System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "yaksokfit.log"), "자가검증 중 예외: " & ex.ToString(), New System.Text.UTF8Encoding(True))
                Catch
                End Try
            End Try
        End Sub

        ' 서버 값이 오기 전에 기본값으로 채운다
        Private Sub 먼저기본값으로()
            ' Passing Nothing makes every key fall back to GradeAgreement.기본값. Recording the
            ' baseline means a save made before the server answers compares against these
            ' defaults.
            _불러오는중 = True
            For g As Integer = 1 To 6
                한줄채우기(g, Nothing)
                _처음값(g) = 한줄값(g)
            Next
            _불러오는중 = False
        End Sub

        ' 서버에서 전 학년을 읽어 채운다 (백그라운드)
        Private Sub 서버에서읽어채우기()
            Dim 시교 As String = AppSettings.gCity
            ' Adds "초등학교" to the school name if it is missing. City, name and year are captured
            ' here so the thread does not read AppSettings.
            Dim 교이 As String = If(AppSettings.gSchool.EndsWith("초등학교"), AppSettings.gSchool, AppSettings.gSchool & "초등학교")
            Dim 년 = CInt(AppSettings.gYear)
            Dim t = New System.Threading.Thread(Sub()
                                                    ' The arrays start at 1. 서버에닿음 becomes True if any
                                                    ' grade returns a non-null result, and details are
                                                    ' fetched only for those grades. Failed grades stay
                                                    ' Nothing.
                                                    Dim 받은(6) As Dictionary(Of String, String)
                                                    Dim 자세히(6) As String
                                                    Dim 서버에닿음 As Boolean = False
                                                    For g As Integer = 1 To 6
                                                        Try
                                                            받은(g) = EduApiClient.GradeSettingLoad(시교, 교이, 년, g)
                                                            If 받은(g) IsNot Nothing Then
                                                                서버에닿음 = True
                                                                Try : 자세히(g) = EduApiClient.GradeSettingLoadDetail(시교, 교이, 년, g) : Catch : End Try
                                                            End If
                                                        Catch
                                                        End Try
                                                    Next
                                                    Try
                                                        ' Controls are touched only through BeginInvoke on
                                                        ' the UI thread. If the form closes between this
                                                        ' check and the call, the Catch absorbs the failure.
                                                        If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Return
                                                        Me.BeginInvoke(Sub() 받은것붓기(받은, 자세히, 서버에닿음))
                                                    Catch
                                                    End Try
                                                End Sub)
            t.IsBackground = True
            t.Start()
        End Sub

        ' 서버에서 받은 값으로 전 학년 행을 채우고 최종 저장 기록을 보인다
        Private Sub 받은것붓기(받은() As Dictionary(Of String, String), 자세히() As String, 닿음 As Boolean)
            ' History is stored first. Rows are then filled under the flag, with Nothing entries
            ' falling back to defaults, and the baseline is reset to what the server holds. After
            ' that come the self-check, the mismatch question and caching the user's own grade.
            Try
                For g As Integer = 1 To 6
                    _저장이력(g) = If(자세히(g), "").Trim()
                Next
                _불러오는중 = True
                For g As Integer = 1 To 6
                    한줄채우기(g, 받은(g))
                    _처음값(g) = 한줄값(g)
                Next
                _불러오는중 = False
                창체합보이기()
                자가검증()
                어긋난학년알림()
                Try
                    Dim 나의학년 = AppSettings.gHaknyun
                    If 나의학년 >= 1 AndAlso 나의학년 <= 6 AndAlso 받은(나의학년) IsNot Nothing Then GradeAgreement.캐시올리기(받은(나의학년), 나의학년)
                Catch
                End Try
                ' If no grade came back, the rows keep their defaults, and the label reports that
                ' saving is unavailable.
                If Not 닿음 Then
                    lblWho.Text = "연결 안 됨 — 저장할 수 없습니다"
                    Return
                End If
                Dim 정한학년 As New List(Of String)
                Dim 최신자세 As String = ""
                Dim 최신때 As String = ""
                Dim 최신g As Integer = 0
                For g As Integer = 1 To 6
                    ' A grade counts as already set when the server returned a non-empty
                    ' dictionary for it.
                    If 받은(g) IsNot Nothing AndAlso 받은(g).Count > 0 Then 정한학년.Add(g & "학년")
                    Dim p = If(자세히(g), "").Trim()
                    If p = "" Then Continue For
                    Dim 그때 = 때뽑기(p)
                    ' The times are compared as ordinal strings, which sorts them by time only
                    ' when they share a fixed-width, year-first format. On a tie the lower grade
                    ' wins, because the test is strictly greater.
                    If String.Compare(그때, 최신때, StringComparison.Ordinal) > 0 Then
                        최신때 = 그때 : 최신자세 = p : 최신g = g
                    End If
                Next
                If 정한학년.Count = 0 Then
                    lblWho.Text = "아직 어느 학년도 정하지 않았습니다 — 채우고 [저장]을 눌러 주세요"
                ElseIf 최신g > 0 Then
                    lblWho.Text = $"최종 저장 : {최신g}학년 · {최신자세}"
                Else
                    lblWho.Text = ""
                End If
            Catch
            End Try
        End Sub

        ' 저장 기록 문구에서 마지막 " · " 뒤의 때 부분만 꺼낸다
        Private Function 때뽑기(원문 As String) As String
            ' For example, "A · B · C" gives "C". Text without the separator is returned whole
            ' after trimming, and Nothing becomes "".
            Try
                Dim s = If(원문, "").Trim()
                Dim j = s.LastIndexOf(" · ", StringComparison.Ordinal)
                If j >= 0 Then Return s.Substring(j + 3).Trim()
                Return s
            Catch
                Return ""
            End Try
        End Function

        ' 한 학년 행을 값으로 채운다 (값이 없으면 기본값)
        Private Sub 한줄채우기(g As Integer, d As Dictionary(Of String, String))
            Dim i As Integer = g - 1
            ' Uses the server value when the key is present and non-empty; otherwise it uses the
            ' grade's default.
            Dim v = Function(key As String) If(d IsNot Nothing AndAlso d.ContainsKey(key) AndAlso d(key) <> "", d(key), GradeAgreement.기본값(key, g))
            Dim 창체분리값 = v("창체분리")
            ' "1" means split and any other value means integrated. Both radios are set explicitly
            ' so that exactly one is checked.
            rdoSplit(i).Checked = (창체분리값 = "1") : rdoTong(i).Checked = (창체분리값 <> "1")
            숫자넣기(numJa(i), v("자시수")) : 숫자넣기(numDong(i), v("동시수")) : 숫자넣기(numJin(i), v("진시수"))
            For dd As Integer = 0 To 4
                숫자넣기(numDay(i, dd), v(GradeAgreement.교시키(dd)))
            Next
            숫자넣기(numMaxP(i), v("최대교시"))
        End Sub
        Private Function 한줄값(g As Integer) As Dictionary(Of String, String)
            ' Reads a row back into the same ten keys that 한줄채우기 writes, as integer strings, so it
            ' can be compared key by key with a baseline.
            Dim i As Integer = g - 1
            Dim d As New Dictionary(Of String, String)
            d("창체분리") = If(rdoSplit(i).Checked, "1", "0")
            d("자시수") = CInt(numJa(i).Value).ToString() : d("동시수") = CInt(numDong(i).Value).ToString() : d("진시수") = CInt(numJin(i).Value).ToString()
            For dd As Integer = 0 To 4
                d(GradeAgreement.교시키(dd)) = CInt(numDay(i, dd).Value).ToString()
            Next
            d("최대교시") = CInt(numMaxP(i).Value).ToString()
            Return d
        End Function
        ' 숫자이고 범위 안이면 넣고, 아니면 0
        Private Sub 숫자넣기(n As NumericUpDown, v As String)
            Dim x As Integer
            ' Text that is not an integer, or that is out of range, becomes 0. For example, "7" in
            ' a box with Maximum 6 gives 0.
            If Integer.TryParse(v, x) AndAlso x >= n.Minimum AndAlso x <= n.Maximum Then n.Value = x Else n.Value = 0
        End Sub

        ' 저장 — 처음 값과 달라진 학년의 바뀐 키만 모아 보낸다
        Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
            Dim 교무 As Boolean = False
            Try : 교무 = AppSettings.Is교무연구() : Catch : End Try
            ' Checks the connection before comparing anything, so the baseline stays as it is when
            ' the server cannot be used.
            If Not EduApiClient.UseServerApi() Then
                EduMsg.Show(Me, "서버에 연결되지 않아 기본설정을 저장하지 못했습니다." & vbCrLf & "인터넷 연결을 확인한 뒤 다시 저장해 주세요.", "시간배당 기본설정")
                Return
            End If
            Try
                Dim 낸이들 As New List(Of String)
                Dim 낸건 As Integer = 0
                For g As Integer = 1 To 6
                    ' 교무연구는 전 학년, 아니면 자기 학년만
                    If Not 교무 AndAlso g <> AppSettings.gHaknyun Then Continue For
                    Dim 보낼 = 한줄값(g)
                    Dim 처음 = _처음값(g)
                    Dim 바뀜 As New Dictionary(Of String, String)
                    For Each kv In 보낼
                        ' If there is no baseline, every key counts as changed and the whole row
                        ' is sent.
                        If 처음 Is Nothing OrElse Not 처음.ContainsKey(kv.Key) OrElse 처음(kv.Key) <> kv.Value Then 바뀜(kv.Key) = kv.Value
                    Next
                    If 바뀜.Count = 0 Then Continue For
                    ' Only the user's own grade also writes the split choice to the local
                    ' database.
                    If g = AppSettings.gHaknyun AndAlso 바뀜.ContainsKey("창체분리") Then
                        EasyEduDb.Save창체분리(g, 바뀜("창체분리") = "1", False, False)
                    End If
                    ' Copied so the callback sees this iteration's grade. VB closures share the
                    ' loop variable, which later iterations change.
                    Dim 이번학년 = g
                    ' If the callback reports failures, it uses BeginInvoke to put the baseline
                    ' back to its value before this save. The changed keys then differ again, and
                    ' the next save resends them.
                    GradeAgreement.SaveBatch(바뀜, g, Sub(okK As Integer, ngK As Integer)
                                                           If ngK > 0 Then
                                                               Try
                                                                   ' 못 보낸 학년은 처음값을 되돌려 다시 저장하면 다시 보낸다
                                                                   Me.BeginInvoke(Sub()
                                                                                      _처음값(이번학년) = 처음
                                                                                      EduMsg.Show(Me, $"{이번학년}학년 기본설정 {ngK}건을 서버에 저장하지 못했습니다." & vbCrLf & "인터넷 연결을 확인한 뒤 다시 저장해 주세요.", "시간배당 기본설정")
                                                                                  End Sub)
                                                               Catch
                                                               End Try
                                                           End If
                                                       End Sub)
                    ' The baseline moves ahead right after the batch call, so a second click sends
                    ' nothing unless the failure callback reverts it.
                    _처음값(g) = 보낼
                    낸이들.Add(g & "학년")
                    낸건 += 바뀜.Count
                Next
                If 낸이들.Count = 0 Then
                    EduToast.Show(Me, "바꾼 것이 없습니다", 1500)
                    Return
                End If
                Dim 낸놈 = GradeAgreement.저장한이()
                If 낸놈 = "" Then 낸놈 = "이름 없음"
                ' The label is built locally from the grades sent, the saver name or "이름 없음", and
                ' the current time, without rereading the server.
                lblWho.Text = $"최종 저장 : {String.Join(" · ", 낸이들)} · {낸놈} · {DateTime.Now:yyyy-MM-dd HH:mm}  (방금)"
                EduToast.Show(Me, $"{String.Join(" · ", 낸이들)} 설정 {낸건}건을 저장했습니다 — 동학년이 열 때 안내됩니다", 1500)
            Catch ex As Exception
                EduMsg.Show(Me, "저장 중 문제가 생겼습니다: " & ex.Message, "시간배당 기본설정")
            End Try
        End Sub

        Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
            Me.Close()
        End Sub

        ' 통계를 물을 설정키
        Private Function 통계키들() As List(Of String)
            Return 다루는키들
        End Function

        ' 상위 세 값과 비율을 한 줄로
        Private Function 통계글(st As List(Of Tuple(Of String, Integer)), Optional 값꾸밈 As Func(Of String, String) = Nothing) As String
            ' Percentages use counts over the sum of all entries, and only the first three entries
            ' in the given order are shown. For example, counts 6, 3 and 1 give 60%, 30% and 10%.
            ' A 2-of-3 count rounds to 67%, and the hidden entries can make the shown total less
            ' than 100.
            If st Is Nothing OrElse st.Count = 0 Then Return "자료 없음"
            Dim 전체 As Integer = st.Sum(Function(t) t.Item2)
            If 전체 <= 0 Then Return "자료 없음"
            Dim 결과 As New List(Of String)
            For Each 수 In st.Take(3)
                Dim 값 = If(값꾸밈 IsNot Nothing, 값꾸밈(수.Item1), 수.Item1)
                결과.Add($"{값} {CInt(수.Item2 * 100 / 전체)}%")
            Next
            Return String.Join(" · ", 결과)
        End Function

        Private Sub btnOthers_Click(sender As Object, e As EventArgs) Handles btnOthers.Click
            ' Uses the user's grade, or grade 1 when the setting is outside 1 to 6.
            Dim 화살표 As Integer = AppSettings.gHaknyun
            If 화살표 < 1 OrElse 화살표 > 6 Then 화살표 = 1
            Dim oldCur = Me.Cursor
            Try
                Me.Cursor = Cursors.WaitCursor
                Dim 결과들 As New Dictionary(Of String, List(Of Tuple(Of String, Integer)))
                Dim 닿음 As Boolean = False
                ' One synchronous request per key runs on the UI thread under the wait cursor.
                ' Keys that return Nothing are left out, and any non-null reply counts as reached.
                For Each 키 In 통계키들()
                    Dim 수 = EduApiClient.GradeSettingStats(AppSettings.gYear, 화살표, 키)
                    If 수 IsNot Nothing Then 닿음 = True : 결과들(키) = 수
                Next
                If Not 닿음 Then
                    EduMsg.Show(Me, "서버에 연결하지 못해 다른 학교 자료를 볼 수 없습니다.", "다른 학교는?")
                    Return
                End If
                ' 키별 응답 수 중 가장 큰 값
                Dim 회수최대 As Integer = 0
                ' The largest answer count over all keys. A value under 3 adds the caution line.
                For Each kv In 결과들
                    If kv.Value IsNot Nothing Then 회수최대 = Math.Max(회수최대, kv.Value.Sum(Function(t) t.Item2))
                Next
                ' Returns Nothing for a key that did not answer, which 통계글 shows as "자료 없음".
                Dim 보이 = Function(kv As String) As List(Of Tuple(Of String, Integer))
                               Return If(결과들.ContainsKey(kv), 결과들(kv), Nothing)
                           End Function
                Dim 분리 = Function(v As String) If(v = "1", "분리", "통합")
                Dim 교시 = Function(v As String) v & "교시"
                Dim 시간 = Function(v As String) v & "시간"
                Dim s As New System.Text.StringBuilder()
                s.AppendLine($"{화살표}학년 — 다른 학교 중앙값")
                If 회수최대 < 3 Then s.AppendLine("아직 자료가 적어 참고만 해 주세요.")
                s.AppendLine()
                s.AppendLine("창체 : " & 통계글(보이("창체분리"), 분리))
                Dim 요일머리() As String = {"월", "화", "수", "목", "금"}
                For d As Integer = 0 To 4
                    s.AppendLine(요일머리(d) & "요일 : " & 통계글(보이(GradeAgreement.교시키(d)), 교시))
                Next
                s.AppendLine("최대 교시 : " & 통계글(보이("최대교시"), 교시))
                s.AppendLine("자율자치 : " & 통계글(보이("자시수"), 시간))
                s.AppendLine("동아리 : " & 통계글(보이("동시수"), 시간))
                s.AppendLine("진로 : " & 통계글(보이("진시수"), 시간))
                EduMsg.Show(Me, s.ToString(), "다른 학교는?")
            Catch ex As Exception
                EduMsg.Show(Me, "통계를 가져오다 문제가 생겼습니다: " & ex.Message, "다른 학교는?")
            Finally
                Me.Cursor = oldCur
            End Try
        End Sub

        ' 학년별 저장 이력을 보인다
        Private Sub lblWho_Click(sender As Object, e As EventArgs) Handles lblWho.Click
            Try
                ' Lists each grade's history as loaded from the server. When no grade has any, no
                ' box is shown at all.
                Dim 목차 As New List(Of String)
                For g As Integer = 1 To 6
                    Dim 기록 As String = If(_저장이력(g), "")
                    목차.Add(g & "학년 — " & If(기록 = "", "아직 저장 안 함", 기록))
                Next
                If 목차.TrueForAll(Function(x) x.EndsWith("아직 저장 안 함")) Then Return
                EduMsg.Show(Me, String.Join(vbCrLf, 목차), "학년별 저장 이력")
            Catch
            End Try
        End Sub
    End Class
End Namespace
