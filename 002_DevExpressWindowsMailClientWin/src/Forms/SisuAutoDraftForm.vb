' Builds a dialog that makes several automatic time-allocation drafts for one grade and lets the
' user pick one of them. The constructor settles a starting grade, builds the controls, then calls
' 다시만들기. 다시만들기 runs again whenever the grade combo changes or a focus subject is checked. It
' refills the focus checklist when the grade changed, asks SisuAutoDraft.Build3 for drafts from
' the checked subjects, and replaces the cards with one card per draft. Each card verifies its
' draft with SisuVerify.Check, and applying a card stores its draft and grade in 고른안 and 고른학년 and
' closes the dialog with OK.
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Modules.Sisubaedang

Namespace Forms

    Public Class SisuAutoDraftForm

        ' [자동안 고르기] 창 — 처음 연 학년을 보여 주되, 창 안에서 ComboBoxEdit로 학년을
        ' 바꿀 수 있다. 학년을 바꾸면 안 만드는 재료도 그 학년 것으로 다시 온다.
        ' 눈금 비교 결과가 있으면 교과별 시수 옆에 물방울로 붙인다.
        '  ‘이 안 적용’은 화면에만 들어간다. 저장은 짜기 창의 [저장]이 한다.

        ' 바깥에서 읽고 쓴다 — 여기서 고른 안과 학년.
        Public Property 고른안 As SisuAutoDraft.안 = Nothing
        ''' <summary>
        ''' Both keep their defaults, Nothing and 0, unless a card's apply button closes the form.
        ''' 고른학년 is the grade the chosen card was built for, which may differ from the grade passed
        ''' to the constructor.
        ''' </summary>
        Public Property 고른학년 As Integer = 0

        ''' <summary>
        ''' The starting grade after clamping in the constructor; it is used only to preselect the
        ''' grade combo.
        ''' </summary>
        Private ReadOnly _처음학년 As Integer
        ''' <summary>
        ''' Drafts from the latest Build3 call, one card each.
        ''' </summary>
        Private _안들 As List(Of SisuAutoDraft.안)

        Private _눈금 As SisuStat.눈금결과 = Nothing    ' 눈금 비교 결과(있으면 물방울로 보여 준다)
        ''' <summary>
        ''' Tooltips are attached only when this equals the grade a card is drawn for, so a 눈금
        ''' result for another grade is not shown.
        ''' </summary>
        Private _눈금학년 As Integer = 0

        Private _고르는중 As Boolean = False    ' 학년마다 선택 칸을 채우는 사이엔 다시 그리지 않도록

        Private _마지막학년 As Integer = 0      ' 카드가 어떤 학년 기준으로 그려졌는지

        ''' <summary>
        ''' 차리기 must run before 다시만들기 because the rebuild reads cboGrade, cboFocus, lblSub and
        ''' pnlCards, which 차리기 creates.
        ''' </summary>
        Public Sub New(학년 As Integer)
            MyBase.New()
            ' A grade outside 1–6 falls back to AppSettings.gHaknyun, and if that is also outside
            ' 1–6 the next line forces 1; for example, 0 with gHaknyun 7 gives 1.
            _처음학년 = If(학년 >= 1 AndAlso 학년 <= 6, 학년, AppSettings.gHaknyun)
            If _처음학년 < 1 OrElse _처음학년 > 6 Then _처음학년 = 1
            차리기()
            다시만들기()
        End Sub

        ''' <summary>
        ''' Builds the fixed layout in this order: header, grade and focus row, footer, then the
        ''' scrolling card area.
        ''' </summary>
        Private Sub 차리기()
            Me.Text = "시간배당 자동 짜기"
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ClientSize = New System.Drawing.Size(1000, 660)
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.BackColor = System.Drawing.Color.White

            Dim pnlHead As New System.Windows.Forms.Panel With {
                .Dock = DockStyle.Top, .Height = 62,
                .BackColor = System.Drawing.Color.FromArgb(230, 238, 248)}
            lblHead = New System.Windows.Forms.Label With {
                .Text = "시간배당 자동 짜기", .AutoSize = True,
                .Font = New System.Drawing.Font("맑은 고딕", 13.0!,
                                                System.Drawing.FontStyle.Bold),
                .ForeColor = System.Drawing.Color.FromArgb(28, 92, 140),
                .Location = New System.Drawing.Point(18, 8)}
            lblSub = New System.Windows.Forms.Label With {
                .AutoSize = True,
                .Font = New System.Drawing.Font("맑은 고딕", 9.0!),
                .ForeColor = System.Drawing.Color.FromArgb(90, 110, 130),
                .Location = New System.Drawing.Point(20, 36)}
            pnlHead.Controls.Add(lblHead)
            pnlHead.Controls.Add(lblSub)
            Me.Controls.Add(pnlHead)

            Dim pnlTop As New System.Windows.Forms.Panel With {
                .Dock = DockStyle.Top, .Height = 96,
                .BackColor = System.Drawing.Color.White}

            ' 학년 고르기 — 이걸 바꾸면 안 만드는 재료도 그 학년 것으로 다시 온다
            Dim lblGrade As System.Windows.Forms.Label = New System.Windows.Forms.Label() With {.Text = "학년", .AutoSize = True, .Location = New Point(20, 14)}
            cboGrade = New DevExpress.XtraEditors.ComboBoxEdit With {.Location = New Point(60, 10), .Width = 90}
            cboGrade.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
            For 값 As Integer = 1 To 6
                cboGrade.Properties.Items.Add(값 & "학년")
            Next
            ' The index is set before the handler below is attached, so this does not trigger a
            ' rebuild; the constructor does the first rebuild itself.
            cboGrade.SelectedIndex = _처음학년 - 1
            AddHandler cboGrade.SelectedIndexChanged, Sub() 다시만들기()

            Dim lblFocus As System.Windows.Forms.Label = New System.Windows.Forms.Label() With {.Text = "중점 교과 (늘릴 것)", .AutoSize = True, .Location = New Point(180, 14)}
            cboFocus = New DevExpress.XtraEditors.CheckedListBoxControl With {.Location = New Point(180, 34), .Size = New Size(760, 52)}
            cboFocus.MultiColumn = True
            cboFocus.ColumnWidth = 92
            ' 중점을 고르면 체크가 반영된 뒤 다시 그린다 — 칸을 채우는 중에는 그리지 않는다.
            AddHandler cboFocus.ItemCheck, Sub()
                                               ' _고르는중 is true while 중점칸채우기 clears and re-adds
                                               ' items, and that refill itself raises ItemCheck.
                                               If _고르는중 Then Exit Sub
                                               If Not Me.IsHandleCreated Then Exit Sub
                                               ' ItemCheck fires before the check state changes, so
                                               ' the rebuild is posted with BeginInvoke to run
                                               ' afterwards, when 고른중점 already sees the new check.
                                               ' The handle test keeps BeginInvoke from being
                                               ' called on a form with no window handle yet.
                                               Me.BeginInvoke(New MethodInvoker(AddressOf 다시만들기))
                                           End Sub

            pnlTop.Controls.AddRange({lblGrade, cboGrade, lblFocus, cboFocus})
            Me.Controls.Add(pnlTop)

            Dim pnlBot As New System.Windows.Forms.Panel With {.Dock = DockStyle.Bottom, .Height = 54, .BackColor = System.Drawing.Color.White}
            Dim btnClose As New DevExpress.XtraEditors.SimpleButton With {.Text = "닫기",
                                                                          .Size = New Size(96, 32),
                                                                          .Location = New Point(Me.ClientSize.Width - 116, 10)}
            btnClose.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
            AddHandler btnClose.Click, Sub() 창닫기()
            Dim lblTip As System.Windows.Forms.Label = New System.Windows.Forms.Label() With {.AutoSize = True, .Location = New Point(20, 18),
                                          .ForeColor = System.Drawing.Color.FromArgb(120, 130, 140),
                                          .Text = "고른 안은 화면에만 들어갑니다 — [저장]을 눌러야 확정됩니다."}
            pnlBot.Controls.AddRange({lblTip, btnClose})
            Me.Controls.Add(pnlBot)

            pnlCards = New System.Windows.Forms.FlowLayoutPanel With {.Dock = DockStyle.Fill,
                                                    .AutoScroll = True,
                                                    .Padding = New System.Windows.Forms.Padding(16, 12, 16, 12),
                                                    .BackColor = System.Drawing.Color.White}
            Me.Controls.Add(pnlCards)
            ' Fill docking takes the space left by the docked top and bottom panels only when this
            ' panel is docked last, and bringing it to the front of the z-order makes it last.
            pnlCards.BringToFront()
        End Sub

        Private Function 지금학년() As Integer
            ' The combo items are 1학년 to 6학년 in order, so index 0 maps to grade 1.
            Return cboGrade.SelectedIndex + 1
        End Function

        ' 선택 칸을 그 학년 국가 기준 교과로 다시 채운다 — 배분에서 빠지는 교과는 넣지 않고
        ' 학교자율을 더한다. 이미 고른 것은 그대로 두고, 고른 것이 없으면 기본 교과를 체크한다.
        Private Sub 중점칸채우기(학년 As Integer)
            ' The flag stays set for the whole refill, so the ItemCheck events raised by adding
            ' and checking items neither post a rebuild nor re-enter 다시만들기.
            _고르는중 = True
            Try
                ' The checks are read before Clear, so a check carries over to the new grade for
                ' any subject that exists in both grades.
                Dim 고른중점 As List(Of String) = Me.고른중점()
                cboFocus.Items.Clear()
                For Each k As String In SisuRules.국가기준(학년).Keys
                    If SisuRules.배분제외(k) Then Continue For
                    Dim 체크됨 As Boolean = 고른중점.Contains(k)
                    cboFocus.Items.Add(k, 체크됨)
                Next
                cboFocus.Items.Add("학교자율", 고른중점.Contains("학교자율"))
                ' The defaults apply only when nothing was checked before the refill. Grade 1 or 2
                ' gets 국어, and grade 3 and up gets 국어 and 수학, but only where those names are among
                ' the items.
                If 고른중점.Count = 0 Then
                    Dim 기본 As String() = If(학년 <= 2, {"국어"}, {"국어", "수학"})
                    For i As Integer = 0 To cboFocus.ItemCount - 1
                        If 기본.Contains(cboFocus.GetItemValue(i).ToString()) Then cboFocus.SetItemChecked(i, True)
                    Next
                End If
            Finally
                _고르는중 = False
            End Try
        End Sub

        ''' <summary>
        ''' Returns the checked subject names in checklist order.
        ''' </summary>
        Private Function 고른중점() As List(Of String)
            Dim r As New List(Of String)
            ' Any failure while reading the checklist is swallowed, and the names collected so far
            ' are returned; this can be an empty list.
            Try
                For i As Integer = 0 To cboFocus.ItemCount - 1
                    If cboFocus.GetItemChecked(i) Then r.Add(cboFocus.GetItemValue(i).ToString())
                Next
            Catch
            End Try
            Return r
        End Function

        Private Sub 다시만들기()
            ' Calls that arrive during a checklist refill are dropped.
            If _고르는중 Then Exit Sub

            Dim 학년 As Integer = 지금학년()
            ' On the first call there are no items and _마지막학년 is 0, so the checklist is filled.
            ' After that it is refilled only when the grade differs from the last one drawn, so
            ' checking a focus subject rebuilds the cards without resetting the checklist.
            If cboFocus.ItemCount = 0 OrElse Not 열맞나(학년) Then 중점칸채우기(학년)
            _마지막학년 = 학년

            lblSub.Text = $"{학년}학년 · 국가 기준 총 {SisuRules.국가총계(학년)}시수 · " &
                "총량은 그대로 두고 그 안에서만 나눕니다 (교과군 20% 한도 · 체육·예술 감축 불가)"

            ' The drafts depend on the grade and on the subjects checked right now, including any
            ' defaults just set by the refill.
            _안들 = SisuAutoDraft.Build3(학년, 고른중점())

            ' Old cards and the fonts they set for themselves are released once they are removed.
            ' The fonts are read while the cards are still attached, so inherited ones are Me.Font.
            Dim 옛카드 = pnlCards.Controls.Cast(Of System.Windows.Forms.Control)().ToArray()
            Dim 옛글꼴 = 옛카드.SelectMany(Function(c) c.Controls.Cast(Of System.Windows.Forms.Control)()).
                Select(Function(x) x.Font).Where(Function(f) f IsNot Nothing AndAlso f IsNot Me.Font).Distinct().ToList()
            ' The controls are removed before they are disposed, and the fonts are disposed only
            ' after the labels that used them are gone.
            pnlCards.Controls.Clear()
            For Each 옛 In 옛카드
                옛.Dispose()
            Next
            For Each 글꼴 In 옛글꼴
                글꼴.Dispose()
            Next
            ' The cards are added in the order Build3 returns the drafts.
            For Each 한안 In _안들
                pnlCards.Controls.Add(카드(학년, 한안))
            Next
        End Sub

        ' 그려져 있는 학년과 지금 학년이 같은지
        Private Function 열맞나(g As Integer) As Boolean
            Return _마지막학년 = g
        End Function

        ' 안 카드 하나 — 교과별 시수(국가 기준 → 이 안, 증감 표시), 검산 결과, [이 안 적용] 단추.
        '  - 검산 줄 중 어긋남이 하나라도 있으면 적용 단추를 잠근다 —
        '    고른 안이 규칙(총량·20%·감축 금지)을 지키도록 막아 두는 줄이다.
        '  - 눈금 결과가 있으면 바뀐 교과에 그 증감이 얼마나 드문지 물방울로 붙인다.
        Private Function 카드(학년 As Integer, 안 As SisuAutoDraft.안) As System.Windows.Forms.Control
            ' The layout is driven by the number of subjects in the national standard for the
            ' grade, at 19 pixels per row from y = 78. For example, 10 subjects give 268, the
            ' check label at 280, the button at 322 and a card 368 pixels high.
            Dim 주의높이 = 78 + SisuRules.국가기준(학년).Count * 19
            Dim 검산높이 = 주의높이 + 12
            Dim 단추높이 = 검산높이 + 42

            ' One tooltip per card, used only for the 눈금 hints on changed rows.
            Dim 툴팁 As New System.Windows.Forms.ToolTip With {.AutoPopDelay = 8000, .InitialDelay = 300}

            Dim card As System.Windows.Forms.Panel = New System.Windows.Forms.Panel() With {.Size = New Size(300, 단추높이 + 34 + 12), .Margin = New Padding(8), .BackColor = System.Drawing.Color.FromArgb(248, 251, 255), .BorderStyle = BorderStyle.FixedSingle}
            Dim lblName As System.Windows.Forms.Label = New System.Windows.Forms.Label() With {.Text = 안.이름, .AutoSize = True,
                                     .Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold),
                                     .ForeColor = System.Drawing.Color.FromArgb(28, 92, 140),
                                     .Location = New System.Drawing.Point(12, 10)}
            Dim lblDesc As System.Windows.Forms.Label = New System.Windows.Forms.Label() With {.Text = 안.설명, .Location = New Point(12, 36),
                                     .Size = New Size(274, 36),
                                     .ForeColor = System.Drawing.Color.FromArgb(90, 110, 130)}

            card.Controls.AddRange({lblName, lblDesc})

            ' 교과별 시수 — "이름  국가기준 → 이 안" 한 줄씩(같은 시수도 보여 준다)
            Dim y As Integer = 78
            ' Every subject in the national standard gets a row, including subjects left out of
            ' the focus list. Rows run from the largest increase down to the largest decrease,
            ' with unchanged subjects (a missing key counts as 0) in the middle, and ties are
            ' ordered by name.
            For Each kv As KeyValuePair(Of String, Integer) In
                SisuRules.국가기준(학년).OrderByDescending(
                    Function(x) If(안.증감.ContainsKey(x.Key), 안.증감(x.Key), 0)).ThenBy(Function(x) x.Key)
                Dim 차이 As Integer = If(안.증감.ContainsKey(kv.Key), 안.증감(kv.Key), 0)
                Dim lblGawg As System.Windows.Forms.Label = New System.Windows.Forms.Label() With {.AutoSize = False, .Size = New Size(274, 19),
                                         .Location = New Point(12, y),
                                         .Text = $"{kv.Key}   {kv.Value} → {kv.Value + 차이}"}
                ' Example: 국어 with a standard of 10 and a change of +2 shows "국어   10 → 12  (+2)"
                ' in bold red. A change of -1 shows "(-1)" in bold blue, and unchanged rows stay
                ' grey and plain.
                If 차이 > 0 Then
                    lblGawg.ForeColor = System.Drawing.Color.Red
                    lblGawg.Text &= $"  ({차이:+0})"
                    ' Fonts created here are not Me.Font, so 다시만들기 disposes them when the card is
                    ' replaced.
                    lblGawg.Font = New System.Drawing.Font("맑은 고딕", 9.0!,
                                                           System.Drawing.FontStyle.Bold)
                ElseIf 차이 < 0 Then
                    lblGawg.ForeColor = System.Drawing.Color.Blue
                    lblGawg.Text &= $"  ({차이})"
                    lblGawg.Font = New System.Drawing.Font("맑은 고딕", 9.0!,
                                                           System.Drawing.FontStyle.Bold)
                Else
                    lblGawg.ForeColor = System.Drawing.Color.FromArgb(130, 140, 150)
                End If
                ' 눈금 결과 — 바뀐 교과에 붙인다(이 증감이 얼마나 드문지)
                If _눈금 IsNot Nothing AndAlso _눈금학년 = 학년 AndAlso
                   차이 <> 0 Then
                    ' An empty string from 드묾 means no tooltip. The format +0;-0 writes a change
                    ' as +2 or -1.
                    Dim 드묾 As String = _눈금.드묾(kv.Key, 차이)
                    If 드묾 <> "" Then 툴팁.SetToolTip(lblGawg, $"{kv.Key} {차이:+0;-0} — {드묾}")
                End If
                card.Controls.Add(lblGawg)
                y += 19
            Next

            ' 이 안을 표로 만들어 검산한다
            Dim 표 = SisuAutoDraft.안을표로(학년, 안, AppSettings.gYear)

            ' 검산 — 어긋난 것이 있으면 붉게 알리고 [적용]을 막는다
            Dim 결과 = SisuVerify.Check(학년, AppSettings.gYear, 표)
            ' Lines whose check is 학년군 총계 or 학기 합 are left out, so only the remaining checks
            ' decide the verdict and the button state.
            Dim 날줄 = 결과.줄들.Where(Function(x) x.검사 <> "학년군 총계" AndAlso x.검사 <> "학기 합").ToList()
            Dim 어긋남 = 날줄.Where(Function(x) x.판정 = SisuVerify.등급.어긋남).ToList()
            Dim 검산표 As New System.Windows.Forms.Label With {.Location = New Point(12, 검산높이), .Size = New Size(274, 38)}
            ' If any check fails, the label lists the message of each failing line, joined by
            ' slashes.
            If 어긋남.Count = 0 Then
                검산표.Text = "검산 통과 — 총량·20% 한도·감축 금지 모두 지킴"
                검산표.ForeColor = System.Drawing.Color.FromArgb(30, 110, 60)
            Else
                검산표.Text = "검산 어긋남 — " & String.Join(" / ", 어긋남.Select(Function(x) x.말))
                검산표.ForeColor = System.Drawing.Color.FromArgb(200, 40, 40)
            End If
            card.Controls.Add(검산표)

            ' The button has the same width as the rows and sits at 단추높이, computed above.
            Dim btn As New SimpleButton With {.Text = "이 안 적용", .Size = New Size(274, 34), .Location = New Point(12, 단추높이)}
            btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
            btn.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            btn.Appearance.BackColor = System.Drawing.Color.FromArgb(47, 111, 180)
            btn.Appearance.ForeColor = System.Drawing.Color.White
            btn.Appearance.Options.UseBackColor = True
            btn.Appearance.Options.UseForeColor = True
            btn.Appearance.Options.UseFont = True
            btn.AppearanceDisabled.BackColor = System.Drawing.Color.FromArgb(214, 220, 228)
            btn.AppearanceDisabled.ForeColor = System.Drawing.Color.FromArgb(140, 150, 160)
            btn.AppearanceDisabled.Options.UseBackColor = True
            btn.AppearanceDisabled.Options.UseForeColor = True
            btn.Cursor = Cursors.Hand
            btn.Enabled = 어긋남.Count = 0  ' 어긋남이 있는 안은 적용을 막는다
            ' The handler captures this card's draft and grade; a grade change rebuilds and
            ' disposes the card, so the handler only fires for a current card.
            AddHandler btn.Click, Sub()
                                      고른안 = 안
                                      고른학년 = 학년
                                      Me.DialogResult = DialogResult.OK
                                      Me.Close()
                                  End Sub
            card.Controls.Add(btn)

            Return card
        End Function

        Private Sub 창닫기()
            ' Cancel leaves 고른안 and 고른학년 untouched.
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End Sub

    End Class

End Namespace
