' Collects lunch times for many class rows at once through a modal dialog built in code, and also
' copies timetable values between rows, resets rows to standard times, opens a related form and
' asks about saving on close. Every editing path changes the 학급시정 objects in _줄 in memory, sets
' _바뀜, then calls 시간축맞추기, invalidates pnlGrid and calls 옆칸갱신, in that order. Nothing is written
' until the form closes and the user answers Yes. Copied, reset and bulk-filled rows get 물려받음
' False, which the closing save uses to pick rows.
Imports DevExpress.WindowsMailClient.Win.Modules.Sijeong
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class SijeongForm
    Inherits EduXtraForm

#Region "한꺼번에 넣기"
    ''' <summary>
    ''' Rows are grouped by the key SijeongBulk.열쇠 returns for the current grouping mode, and the
    ''' dialog shows one editor row per key. On OK and a clean check, the values are written to
    ''' every row in _줄 that shares that key. 첫물음 only changes the header and hint text.
    ''' </summary>
    Friend Sub 한꺼번에넣기(Optional 첫물음 As Boolean = False)

        ' With no rows there is nothing to group, so no dialog is shown.
        If _줄.Count = 0 Then Exit Sub

        ' The starting mode follows rdoByClass when that control exists, and is per-grade
        ' otherwise.
        Dim 반별 As Boolean = rdoByClass IsNot Nothing AndAlso rdoByClass.Checked
        Dim 칼러 As New List(Of String)
        Dim 줄맵 As New Dictionary(Of String, 학급시정)
        ' Rebuilds 칼러 (keys in _줄 order) and 줄맵 (key to first row with that key). Rows with a
        ' Nothing key are left out, and a repeated key keeps its first row. Index i in 칼러 must
        ' match index i in the editor lists that 그리기 builds.
        Dim 줄모으기 As VoidAction =
            Sub()
                칼러.Clear() : 줄맵.Clear()
                For Each r In _줄
                    Dim 열 = SijeongBulk.열쇠(r, 반별)
                    If 열 Is Nothing OrElse 줄맵.ContainsKey(열) Then Continue For
                    칼러.Add(열) : 줄맵(열) = r
                Next
            End Sub
        줄모으기.Invoke()

        Using doi As New DevExpress.XtraEditors.XtraForm
            doi.Text = "급식시간 입력"
            doi.StartPosition = FormStartPosition.CenterParent
            doi.FormBorderStyle = FormBorderStyle.FixedDialog
            doi.ShowIcon = False
            doi.ShowInTaskbar = False
            doi.MinimizeBox = False
            doi.MaximizeBox = False
            doi.Font = New Font("맑은 고딕", 9.5F)

            Dim 가운데글 As TextAction(Of DevExpress.XtraEditors.TextEdit) =
                Sub(te)
                    te.Properties.Appearance.Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
                    te.Properties.Appearance.Options.UseFont = True
                    te.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                    te.Properties.Appearance.Options.UseTextOptions = True
                End Sub

            ' Body height is 34 px per row plus 60, clamped to 150..440. For example, 3 rows give
            ' 162, 1 row gives 150 and 12 rows give 440. A 162 body makes the client height
            ' 216+162+104 = 482.
            Dim 몸높이 = Math.Min(440, Math.Max(150, _줄.Count * 34 + 60))
            doi.ClientSize = New Size(880, 216 + 몸높이 + 104)
            doi.BackColor = Color.White

            Dim 꼭대기 = New System.Windows.Forms.Label With {
                .Text = If(첫물음, "급식이 몇 시에 시작합니까?", "급식시간 입력"),
                .Font = New Font("맑은 고딕", 13.0F, FontStyle.Bold), .ForeColor = Color.FromArgb(150, 95, 10),
                .Location = New Point(20, 18), .AutoSize = False, .Size = New Size(840, 30)}
            Dim 부림 = New System.Windows.Forms.Label With {
                .Text = If(첫물음, "이 학교는 아직 급식 시각이 없습니다. 여기서 한 번만 넣으면 시정표가 다 만들어집니다.",
                           "다음 교시 칸을 비워 두면 급식이 끝나는 때가 곧 그 교시 시작이 됩니다."),
                .ForeColor = Color.FromArgb(106, 122, 139),
                .Location = New Point(20, 50), .AutoSize = False, .Size = New Size(840, 22)}

            Dim 단위라디오 = New System.Windows.Forms.RadioButton With {
                .Text = "학년마다", .Checked = Not 반별, .Location = New Point(20, 80), .AutoSize = True}
            Dim 학급단위라디오 = New System.Windows.Forms.RadioButton With {
                .Text = "학급마다 (반별로 다를 때)", .Checked = 반별, .Location = New Point(210, 80), .AutoSize = True}

            ' Batch controls set the first-row start, a stagger from 0 to 60 minutes (default 10)
            ' and a lunch length from 10 to 90 minutes (default 50). The lunch length is the
            ' single value used for every key when values are read.
            Dim 일괄판 = New System.Windows.Forms.Panel With {
                .Location = New Point(20, 110), .Size = New Size(840, 66), .BackColor = Color.FromArgb(252, 246, 236)}
            Dim 일괄표 = New System.Windows.Forms.Label With {
                .Text = "일괄입력", .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold), .ForeColor = Color.FromArgb(150, 95, 10),
                .Location = New Point(왼여백, 8), .AutoSize = True}
            Dim 첫줄라벨 = New System.Windows.Forms.Label With {.Text = "첫 줄 급식", .Location = New Point(왼여백, 36), .AutoSize = True}
            Dim 일괄시간 = New DevExpress.XtraEditors.TextEdit With {.Location = New Point(92, 33), .Width = 80}
            가운데글.Invoke(일괄시간)
            Dim 부터라벨 = New System.Windows.Forms.Label With {.Text = "부터", .Location = New Point(180, 36), .AutoSize = True}
            Dim 누적 = New System.Windows.Forms.NumericUpDown With {
                .Location = New Point(220, 33), .Width = 60, .Minimum = 0, .Maximum = 60, .Value = 10}
            Dim 누적라벨 = New System.Windows.Forms.Label With {.Text = "분씩 늦게 · 급식", .Location = New Point(288, 36), .AutoSize = True}
            Dim 급식분일괄 = New System.Windows.Forms.NumericUpDown With {
                .Location = New Point(404, 33), .Width = 60, .Minimum = 10, .Maximum = 90, .Value = 50}
            Dim 분라벨 = New System.Windows.Forms.Label With {.Text = "분", .Location = New Point(472, 36), .AutoSize = True}
            Dim 일괄줄 = New DevExpress.XtraEditors.SimpleButton With {.Text = "일괄적용", .Location = New Point(510, 29), .Size = New Size(100, 32)}
            일괄판.Controls.AddRange(New System.Windows.Forms.Control() {일괄표, 첫줄라벨, 일괄시간, 부터라벨, 누적, 누적라벨, 급식분일괄, 분라벨, 일괄줄})

            ' The first header label is named "h0" so 그리기 can find it and switch its text between
            ' 학급 and 학년 when the mode changes.
            Dim 꼴판 = New System.Windows.Forms.Panel With {
                .Location = New Point(20, 188), .Size = New Size(840, 34 - 6), .BackColor = Color.FromArgb(238, 243, 249)}
            Dim 긁어표 = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            Dim 긁어색 = Color.FromArgb(74, 92, 114)
            꼴판.Controls.AddRange(New System.Windows.Forms.Control() {
                New System.Windows.Forms.Label With {.Text = If(반별, "학급", "학년"), .Name = "h0", .Location = New Point(왼여백, 5), .AutoSize = True, .Font = 긁어표, .ForeColor = 긁어색},
                New System.Windows.Forms.Label With {.Text = "몇 교시 뒤", .Location = New Point(COL몇, 5), .AutoSize = True, .Font = 긁어표, .ForeColor = 긁어색},
                New System.Windows.Forms.Label With {.Text = "급식 시작", .Location = New Point(COL시작, 5), .AutoSize = True, .Font = 긁어표, .ForeColor = 긁어색},
                New System.Windows.Forms.Label With {.Text = "다음 교시 시작", .Location = New Point(COL오, 5), .AutoSize = True, .Font = 긁어표, .ForeColor = 긁어색}
            })

            Dim 몸판 = New System.Windows.Forms.Panel With {
                .Location = New Point(20, 216), .Size = New Size(840, 몸높이), .AutoScroll = True,
                .BackColor = Color.White, .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle}
            Dim 맺음표 = New System.Windows.Forms.Label With {
                .Location = New Point(20, 216 + 몸높이 + 8), .AutoSize = False, .Size = New Size(840, 44), .ForeColor = Color.FromArgb(176, 96, 16),
                .Font = New Font("맑은 고딕", 9.5F)}

            ' The note label spans body+8 to body+52, so the buttons at body+58 sit just below it.
            Dim y = 216 + 몸높이 + 58

            Dim 저장단추 = New DevExpress.XtraEditors.SimpleButton With {
                .Text = "저장", .Location = New Point(650, y), .Size = New Size(100, 34),
                .DialogResult = DialogResult.OK}
            Dim 취소단추 = New DevExpress.XtraEditors.SimpleButton With {
                .Text = "취소", .Location = New Point(760, y), .Size = New Size(100, 34),
                .DialogResult = DialogResult.Cancel}

            Dim 시각칸들 As New List(Of DevExpress.XtraEditors.TextEdit)
            Dim 분칸들 As New List(Of DevExpress.XtraEditors.TextEdit)
            Dim 살잇칸들 As New List(Of System.Windows.Forms.ComboBox)
            ' While set, change handlers skip validation. This keeps 그리기 from running 텃밭Paint once
            ' per control while its lists are only partly filled.
            Dim 거르는중 As Boolean = False

            ' Turns "HH:MM" or "HHMM" into minutes after midnight, or -1. Colons are removed
            ' first, and at least 3 digits are needed. For example, "11:50" gives 1150 and then
            ' 11*60+50 = 710, and "950" gives 590. Blank, "12", "2400" and "1275" all give -1.
            Dim 분읽기 As Func(Of String, Integer) =
                Function(글 As String)
                    Dim 숫자 As Integer
                    글 = If(글, "").Replace(":", "").Trim()
                    If 글.Length < 3 OrElse Not Integer.TryParse(글, 숫자) OrElse 숫자 < 0 Then Return -1
                    If 숫자 \ 100 > 23 OrElse 숫자 Mod 100 > 59 Then Return -1
                    Return (숫자 \ 100) * 60 + 숫자 Mod 100
                End Function

            ' Builds, per key, a tuple of (start minutes, batch lunch length, next-period
            ' minutes). A blank or unreadable field becomes -1.
            Dim 지금가진값 As Func(Of Dictionary(Of String, Tuple(Of Integer, Integer, Integer))) =
                Function()
                    Dim 값들 As New Dictionary(Of String, Tuple(Of Integer, Integer, Integer))
                    For i As Integer = 0 To 시각칸들.Count - 1
                        Dim 시작분 = 분읽기(시각칸들(i).Text)
                        Dim 다음분 = 분읽기(분칸들(i).Text)
                        값들(칼러(i)) = Tuple.Create(시작분, CInt(급식분일괄.Value), 다음분)
                    Next
                    Return 값들
                End Function

            ' Combo indexes 0..3 stand for 3..6 periods before lunch, so the index plus 3 is the
            ' period count.
            Dim 지금살JOJO As Func(Of Dictionary(Of String, Integer)) =
                Function()
                    Dim 값들 As New Dictionary(Of String, Integer)
                    For i As Integer = 0 To 살잇칸들.Count - 1
                        값들(칼러(i)) = 살잇칸들(i).SelectedIndex + 3
                    Next
                    Return 값들
                End Function

            ' Runs the SijeongBulk check on the current editor values and shows the result under
            ' the grid. An empty message clears the note, a message starting with 🔴 shows in red
            ' and any other message shows in amber. This only displays the result and does not
            ' stop OK from closing the dialog.
            Dim 텃밭Paint As Action =
                Sub()
                    Dim 막을말 = SijeongBulk.막을것(SijeongBulk.살피기(_줄, 반별, 지금가진값(), 지금살JOJO()))
                    If 막을말 = "" Then
                        맺음표.Text = ""
                        맺음표.ForeColor = Color.Black
                    ElseIf 막을말.StartsWith("🔴") Then
                        맺음표.Text = 막을말
                        맺음표.ForeColor = Color.FromArgb(198, 40, 40)
                    Else
                        맺음표.Text = 막을말 : 맺음표.ForeColor = Color.FromArgb(176, 96, 16)
                    End If
                End Sub

            ' Replaces the editor rows for the current 칼러, tears down the old controls first and
            ' validates once at the end, after the suppress flag is cleared.
            Dim 그리기 As Action =
                Sub()
                    거르는중 = True
                    Try
                        꼴판.Controls("h0").Text = If(반별, "학급", "학년")
                        ' The snapshot is taken because Clear removes the controls without
                        ' disposing them and leaves nothing to iterate.
                        Dim 옛것 = 몸판.Controls.Cast(Of System.Windows.Forms.Control)().ToArray()
                        몸판.Controls.Clear() : 시각칸들.Clear() : 분칸들.Clear() : 살잇칸들.Clear()
                        For Each c In 옛것
                            Dim 옛꼴 As Font = Nothing
                            If TypeOf c Is DevExpress.XtraEditors.TextEdit Then
                                옛꼴 = DirectCast(c, DevExpress.XtraEditors.TextEdit).Properties.Appearance.Font
                            ElseIf TypeOf c Is System.Windows.Forms.Label Then
                                옛꼴 = c.Font
                            End If
                            c.Dispose()
                            ' These fonts were created for each label and TextEdit, so they are
                            ' released along with their control. The combo boxes use the inherited
                            ' font and are skipped.
                            If 옛꼴 IsNot Nothing Then 옛꼴.Dispose()
                        Next
                        For i As Integer = 0 To 칼러.Count - 1
                            Dim 줄 As 학급시정 = 줄맵(칼러(i))
                            ' Rows sit 34 px apart, starting 6 px down. Row 2, for example, is at
                            ' 74.
                            Dim h = i * 34 + 6
                            Dim 머리 As New System.Windows.Forms.Label With {
                                .Text = 칼러(i), .Location = New Point(왼여백, h + 5),
                                .AutoSize = True, .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)}
                            Dim 살잇 As New System.Windows.Forms.ComboBox With {
                                .Location = New Point(COL몇, h + 2), .Width = 96, .DropDownStyle = ComboBoxStyle.DropDownList}
                            For v = 3 To 6
                                살잇.Items.Add(v.ToString() + "교시 뒤")
                            Next
                            살잇.SelectedIndex = Math.Min(Math.Max(줄.급식앞교시, 3), 6) - 3
                            Dim 시간 = New DevExpress.XtraEditors.TextEdit With {
                                .Location = New Point(COL시작, h), .Width = 80, .EditValue = 줄.급식시작}
                            가운데글.Invoke(시간)
                            Dim 분 = New DevExpress.XtraEditors.TextEdit With {
                                .Location = New Point(COL오, h), .Width = 80, .EditValue = 줄.오교시시작}
                            가운데글.Invoke(분)
                            ' Any edit revalidates straight away unless 그리기 is filling the
                            ' controls.
                            AddHandler 살잇.SelectedIndexChanged, Sub(o, a) If Not 거르는중 Then 텃밭Paint()
                            AddHandler 시간.EditValueChanged, Sub(o, a) If Not 거르는중 Then 텃밭Paint()
                            AddHandler 분.EditValueChanged, Sub(o, a) If Not 거르는중 Then 텃밭Paint()
                            시각칸들.Add(시간) : 분칸들.Add(분) : 살잇칸들.Add(살잇)
                            몸판.Controls.AddRange(New System.Windows.Forms.Control() {머리, 살잇, 시간, 분})
                        Next
                    Finally
                        거르는중 = False
                    End Try
                    텃밭Paint()
                End Sub
            그리기.Invoke()

            ' Prefills the batch time from the first row's start, or uses "11:50" when that is
            ' blank. An EditValue of Nothing counts as blank.
            If 시각칸들.Count > 0 Then
                Dim 지금 = If(시각칸들(0).EditValue, "").ToString()
                일괄시간.EditValue = If(지금 = "", "11:50", 지금)
            End If
            ' CheckedChanged fires on both radios, so only the one that became checked regroups
            ' and redraws. Redrawing reloads values from the rows in 줄맵, so unsaved typing in the
            ' editors is lost.
            AddHandler 단위라디오.CheckedChanged,
                Sub(o, a)
                    If Not 단위라디오.Checked Then Exit Sub
                    반별 = False : 줄모으기.Invoke() : 그리기.Invoke()
                End Sub
            AddHandler 학급단위라디오.CheckedChanged,
                Sub(o, a)
                    If Not 학급단위라디오.Checked Then Exit Sub
                    반별 = True : 줄모으기.Invoke() : 그리기.Invoke()
                End Sub
            ' An unreadable batch time does nothing. Otherwise row i gets first + i × stagger. For
            ' example, 11:50 with a stagger of 10 gives 11:50, 12:00 and 12:10. Next-period fields
            ' are cleared so they fall back to lunch end. Past midnight the text becomes "24:00"
            ' or later, which 분읽기 then reads as -1.
            AddHandler 일괄줄.Click,
                Sub(o, a)
                    Dim 첫 = 분읽기(일괄시간.Text)
                    If 첫 < 0 Then Exit Sub
                    For i As Integer = 0 To 시각칸들.Count - 1
                        시각칸들(i).EditValue = 분글(첫 + i * CInt(누적.Value))
                        분칸들(i).EditValue = ""
                    Next
                    텃밭Paint()
                End Sub
            doi.AcceptButton = 저장단추 : doi.CancelButton = 취소단추
            doi.Controls.AddRange(New System.Windows.Forms.Control() {
                꼭대기, 부림, 단위라디오, 학급단위라디오, 일괄판, 꼴판, 몸판, 맺음표, 저장단추, 취소단추})

            ' When this environment variable is "1", a timer closes the dialog with OK 1.2 s after
            ' it is shown. The save path below then runs on the prefilled values.
            If Environment.GetEnvironmentVariable("EASYEDU_024BULKCAP") = "1" Then
                Dim 거울 As New System.Windows.Forms.Timer With {.Interval = 1200}
                AddHandler doi.Shown, Sub(o, a) 거울.Start()
                AddHandler 거울.Tick,
                    Sub(o, a)
                        거울.Stop() : doi.DialogResult = DialogResult.OK : doi.Close()
                    End Sub
            End If

            ' Cancel or closing the window leaves every row untouched.
            If doi.ShowDialog(Me) <> DialogResult.OK Then Exit Sub

            Dim 지금값 = 지금가진값()
            ' The check is run again on the final values. Any non-empty message, red or amber,
            ' stops the write, and the 🔴 mark is removed before the message is shown.
            Dim 막힘 = SijeongBulk.막을것(SijeongBulk.살피기(_줄, 반별, 지금값, 지금살JOJO()))
            If 막힘 <> "" Then
                EduMsg.Show(Me, 막힘.Replace("🔴", "") +
                    vbCrLf + vbCrLf + "다음 교시 시각을 비우면 급식 끝 시각이 됩니다.", "급식시간 입력")
                Exit Sub
            End If

            ' 적어 counts rows written, not keys. A key whose start time is unreadable is skipped,
            ' and its rows keep their old values.
            Dim 적어 = 0
            For Each kv In 지금값
                If kv.Value.Item1 < 0 Then Continue For
                ' The period count falls back to 4 when the key is not among the editor rows.
                ' Otherwise it is read from that key's combo.
                Dim 앞 = 4
                Dim p As Integer = 칼러.IndexOf(kv.Key)
                If p >= 0 AndAlso p < 살잇칸들.Count Then 앞 = 살잇칸들(p).SelectedIndex + 3
                For Each r As 학급시정 In _줄
                    If SijeongBulk.열쇠(r, 반별) <> kv.Key Then Continue For
                    r.급식시작 = 학급시정.시각(kv.Value.Item1)
                    r.급식분 = kv.Value.Item2
                    ' A -1 next-period value is stored as an empty string rather than a time.
                    r.오교시시작 = If(kv.Value.Item3 < 0, "", 학급시정.시각(kv.Value.Item3))
                    r.급식앞교시 = 앞
                    r.물려받음 = False : 적어 += 1
                Next
            Next
            ' The selection index is raised to at least 0 before the shared refresh sequence runs.
            _바뀜 = True : _고른 = If(_고른 < 0, 0, _고른) : 시간축맞추기() : pnlGrid.Invalidate() : 옆칸갱신()
            EduMsg.Show(Me, "학급 " & 적어 & "곳에 넣었습니다." +
                    vbCrLf + "[저장]을 눌러야 남습니다.", "한꺼번에 넣기")
        End Using
    End Sub

    ''' <summary>
    ''' Formats minutes as two-digit HH:MM, for example 710 gives "11:50". Negative input gives "",
    ''' and there is no wrap at 24 hours.
    ''' </summary>
    Private Shared Function 분글(mm As Integer) As String
        If mm < 0 Then Return ""
        Return (mm \ 60).ToString("00") + ":" + (mm Mod 60).ToString("00")
    End Function
#End Region

#Region "베끼기"
    ''' <summary>
    ''' Copies the selected row onto every other row with the same 학년. It does nothing when no row
    ''' is selected.
    ''' </summary>
    Private Sub btnSame_Click(sender As System.Object, e As System.EventArgs) Handles btnSame.Click

        If _고른 < 0 Then Exit Sub
        Dim src = _줄(_고른)
        For Each r As 학급시정 In _줄
            If r Is src Then Continue For
            If r.학년 = src.학년 Then 베끼기(src, r)
        Next
        _바뀜 = True
        시간축맞추기()
        pnlGrid.Invalidate() : 옆칸갱신()
    End Sub

    Private Sub btnCopyUp_Click(sender As System.Object, e As System.EventArgs) Handles btnCopyUp.Click
        ' The first row has no row above it, and -1 means no selection, so both cases return
        ' without changes.
        If _고른 <= 0 Then Exit Sub
        베끼기(_줄(_고른 - 1), _줄(_고른))
        _바뀜 = True
        시간축맞추기()
        pnlGrid.Invalidate() : 옆칸갱신()
    End Sub

    ''' <summary>
    ''' For each 학년 from 1 to 6, the first row of that grade in _줄 order is copied onto the grade's
    ''' other rows. Grades with a single row, and any 학년 outside 1..6, are left alone.
    ''' </summary>
    Private Sub btnFillGrade_Click(sender As System.Object, e As System.EventArgs) Handles btnFillGrade.Click
        For 학년 As Integer = 1 To 6
            Dim 반들 = _줄.Where(Function(r) r.학년 = 학년).ToList()
            If 반들.Count <= 1 Then Continue For
            Dim src = 반들(0)
            For j As Integer = 1 To 반들.Count - 1
                베끼기(src, 반들(j))
            Next
        Next
        _바뀜 = True
        시간축맞추기()
        pnlGrid.Invalidate() : 옆칸갱신()
    End Sub

    ''' <summary>
    ''' Copies the nine timetable fields but leaves 학년 and 반 alone. Clearing 물려받음 lets the closing
    ''' save include the target row.
    ''' </summary>
    Private Shared Sub 베끼기(src As 학급시정, dst As 학급시정)
        dst.첫교시 = src.첫교시
        dst.수업분 = src.수업분
        dst.쉬는분 = src.쉬는분
        dst.중간놀이분 = src.중간놀이분
        dst.급식시작 = src.급식시작
        dst.급식분 = src.급식분
        dst.오교시시작 = src.오교시시작
        dst.최대교시 = src.최대교시
        dst.급식앞교시 = src.급식앞교시
        dst.물려받음 = False
    End Sub

#Region "기본시간"
    ''' <summary>
    ''' Asks for a 09:00 or 09:10 first period, then replaces every row object in _줄 with 학급시정.표준형
    ''' for its 학년 and 반. On Cancel, Exit Sub leaves the method inside the Using block, so no
    ''' refresh runs and _바뀜 stays as it was.
    ''' </summary>
    Private Sub btnStd_Click(sender As System.Object, e As System.EventArgs) Handles btnStd.Click
        Using mount As New DevExpress.XtraEditors.XtraForm
            mount.Text = "기본시간 적용"
            mount.StartPosition = FormStartPosition.CenterParent
            mount.FormBorderStyle = FormBorderStyle.FixedDialog
            mount.ClientSize = New Size(440, 3 * 56)
            mount.ShowIcon = False
            mount.ShowInTaskbar = False
            mount.MinimizeBox = False
            mount.MaximizeBox = False
            mount.Font = New Font("맑은 고딕", 9.5F)
            Dim label = New System.Windows.Forms.Label With {
                .Text = "기본시간으로 새로 깝니다 — 지금 값은 사라집니다.",
                .Location = New Point(18, 16), .AutoSize = False, .Size = New Size(404, 40)}
            Dim radio0900 = New System.Windows.Forms.RadioButton With {
                .Text = "1교시 09:00 시작", .Checked = True, .Location = New Point(30, 66), .AutoSize = True}
            Dim radio0910 = New System.Windows.Forms.RadioButton With {
                .Text = "1교시 09:10 시작", .Location = New Point(210, 66), .AutoSize = True}
            Dim 적용단추 = New DevExpress.XtraEditors.SimpleButton With {
                .Text = "적용", .Location = New Point(242, 118), .Size = New Size(84, 30),
                .DialogResult = DialogResult.OK}
            Dim 취소단추 = New DevExpress.XtraEditors.SimpleButton With {
                .Text = "취소", .Location = New Point(334, 118), .Size = New Size(84, 30),
                .DialogResult = DialogResult.Cancel}
            mount.AcceptButton = 적용단추 : mount.CancelButton = 취소단추
            mount.Controls.AddRange(New System.Windows.Forms.Control() {label, radio0900, radio0910, 적용단추, 취소단추})
            ' Everything below runs only after 적용 is pressed.
            If mount.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            ' radio0910 is the 09:10 choice, and the default radio0900 is 09:00.
            Dim 시 As String = If(radio0910.Checked, "0910", "0900")
            For i As Integer = 0 To _줄.Count - 1
                Dim 깔 As 학급시정 = _줄(i)
                ' The row object is replaced rather than edited, so every earlier field value on
                ' that row is dropped.
                Dim 씨 = 학급시정.표준형(깔.학년, 깔.반)
                씨.첫교시 = 시
                씨.물려받음 = False
                _줄(i) = 씨
            Next
        End Using
        _바뀜 = True
        시간축맞추기()
        pnlGrid.Invalidate() : 옆칸갱신()
    End Sub
#End Region

#Region "명찰"
    ''' <summary>
    ''' Opens the form through 창관리.하나만열기 with its type and a factory. Any exception is reported in a
    ''' message box instead of propagating.
    ''' </summary>
    Private Sub btnToRoom_Click(sender As System.Object, e As System.EventArgs) Handles btnToRoom.Click
        Try
            창관리.하나만열기(GetType(SpecialRoomAssignForm),
                              Function() New SpecialRoomAssignForm, Me)
        Catch ex As Exception
            EduMsg.Show(Me, "특별실 배정을 열지 못했습니다: " + ex.Message, "학급 시정표")
        End Try
    End Sub

#End Region

#End Region

#Region "닫기"
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only prompts when something changed. Cancel keeps the form open, No closes and drops the
    ''' edits, and Yes saves before closing.
    ''' </summary>
    Private Sub SijeongForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not _바뀜 Then Exit Sub
        Dim 답 = EduMsg.Show(Me, "고친 것을 저장할까요?", "학급 시정표", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
        If 답 = DialogResult.Cancel Then
            e.Cancel = True
        ElseIf 답 = DialogResult.Yes Then
            Try
                ' Only rows with 물려받음 False are written. Any exception from the save is shown
                ' and the form stays open with the edits in place.
                SijeongStore.여러줄저장(_줄.Where(Function(r) Not r.물려받음), "")
            Catch ex As Exception
                EduMsg.Show(Me, "저장하지 못했습니다: " + ex.Message, "학급 시정표")
                e.Cancel = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Repaints the grid on resize.
    ''' </summary>
    Private Sub SijeongForm_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        pnlGrid.Invalidate()
    End Sub

#End Region

End Class
End Namespace
