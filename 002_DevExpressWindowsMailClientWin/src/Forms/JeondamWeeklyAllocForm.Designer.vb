Namespace Forms
Partial Public Class JeondamWeeklyAllocForm
    Inherits EduXtraForm

    Public Sub VerifyHwpxHeadless()
        Dim ctx As New SheetContext(Nothing)
        Dim log As New System.Text.StringBuilder()
        log.AppendLine("=== 208 한글(HWPX) 출력 검증 " & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
        log.AppendLine("신분: " & sido & " / " & schoolFull & " / " & tyear & " " & hakki)

        ' 검증 기준: "조회 직후"(디스크 원본) + "Recalc 뒤 출력"(파일이 실제 받는 값).
        ctx.Sheet = fpAlloc.ActiveSheet
        Dim rowsOf As New TailSelector(Of String, System.Collections.Generic.List(Of String))(AddressOf ctx.BuildVisibleRowDetails)

        log.AppendLine("① 조회 직후")
        For Each l In rowsOf.Invoke("") : log.AppendLine(l) : Next

        Recalc()
        log.AppendLine("② Recalc 뒤(출력 직전 상태)")
        For Each l In rowsOf.Invoke("") : log.AppendLine(l) : Next

        Dim exported As String = ""
        Try
            exported = 모델로내보내기(False)
        Catch ex As System.Exception
            log.AppendLine("🔴내보내기 예외: " & ex.Message)
        End Try
        log.AppendLine("③ HWPX: " & If(exported = "", "🔴실패", exported))

        If exported <> "" AndAlso System.IO.File.Exists(exported) Then
            Try
                Dim texts As New System.Collections.Generic.List(Of String)()
                Using fs = System.IO.File.OpenRead(exported)
                    Using zf As New System.IO.Compression.ZipArchive(fs, System.IO.Compression.ZipArchiveMode.Read)
                        For Each entry In zf.Entries
                            If Not entry.FullName.EndsWith("section0.xml") Then Continue For
                            Using sr As New System.IO.StreamReader(entry.Open(), System.Text.Encoding.UTF8)
                                Dim xml = sr.ReadToEnd()
                                For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(xml, "<hp:t>([^<]*)</hp:t>")
                                    texts.Add(System.Net.WebUtility.HtmlDecode(m.Groups(1).Value))
                                Next
                            End Using
                        Next
                    End Using
                End Using
                log.AppendLine("   파일 속 글 " & texts.Count & "개")
                Dim fail As Integer = 0
                For r As Integer = ROW_T_FIRST To ROW_T_LAST Step 2
                    If Not ctx.Sheet.GetRowVisible(r) Then Continue For
                    Dim who = (ctx.Sheet.Cells(r, COL_GRADE).Text & "").Trim()
                    Dim dsc = (ctx.Sheet.Cells(r, COL_DESC).Text & "").Trim()
                    Dim okW = (who = "" OrElse texts.Contains(who))
                    Dim okD = True
                    If dsc <> "" Then
                        For Each p In dsc.Replace(vbCrLf, vbLf).Split(vbLf)
                            If p.Trim() <> "" AndAlso Not texts.Contains(p.Trim()) Then okD = False
                        Next
                    End If
                    If Not okW OrElse Not okD Then fail += 1
                    log.AppendLine("   " & ctx.Sheet.Cells(r, COL_SLOT).Text & " [" & ctx.Sheet.Cells(r, COL_SUBJ).Text & "] 학년「" & who & "」" &
                                   If(okW, "✓", "✗") & " · 비고「" & dsc.Replace(vbLf, "⏎") & "」" & If(okD, "✓", "✗"))
                Next
                log.AppendLine("결과: " & If(fail = 0, "PASS", "FAIL " & fail & "줄"))
            Catch ex As System.Exception
                log.AppendLine("🔴파일 읽기 예외: " & ex.ToString())
            End Try
        End If

        Try
            System.IO.File.WriteAllText(
                System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "weeklyalloc_hwpx.log"),
                log.ToString(), System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    Private Function Esc(ByVal t As String) As String
        Return If(t Is Nothing, "", t.Replace("\", "\\").Replace("'", "''"))
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblSubtitle = New System.Windows.Forms.Label()
        Me.lblProperCount = New System.Windows.Forms.Label()
        Me.cboHakki = New System.Windows.Forms.ComboBox()
        Me.btnRealCount = New System.Windows.Forms.Button()
        Me.btnPlanCheck = New System.Windows.Forms.Button()
        Me.btnHwp = New System.Windows.Forms.Button()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.btnLoadJeondam = New System.Windows.Forms.Button()
        Me.btnLoadBigyo = New System.Windows.Forms.Button()
        Me.gridHost = New System.Windows.Forms.Panel()
        Me.fpAlloc = New FarPoint.Win.Spread.FpSpread()
        Me.fpAlloc_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.fpHidden = New FarPoint.Win.Spread.FpSpread()
        Me.fpHidden_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblLastSave = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.headerPanel.SuspendLayout()
        Me.gridHost.SuspendLayout()
        CType(Me.fpAlloc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpAlloc_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpHidden, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpHidden_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.btnLoad)
        Me.headerPanel.Controls.Add(Me.btnLoadJeondam)
        Me.headerPanel.Controls.Add(Me.btnLoadBigyo)
        Me.headerPanel.Controls.Add(Me.btnHwp)
        Me.headerPanel.Controls.Add(Me.btnPlanCheck)
        Me.headerPanel.Controls.Add(Me.btnRealCount)
        Me.headerPanel.Controls.Add(Me.cboHakki)
        Me.footerPanel.Controls.Add(Me.lblProperCount)
        Me.headerPanel.Controls.Add(Me.lblSubtitle)
        Me.headerPanel.Controls.Add(Me.lblTitle)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1500, 82)
        Me.headerPanel.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 15.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(26, 16)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "전담 주당 수업시수 배당"
        Me.lblTitle.TabIndex = 0
        '
        'lblSubtitle
        '
        Me.lblSubtitle.AutoSize = True
        Me.lblSubtitle.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblSubtitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.lblSubtitle.Location = New System.Drawing.Point(28, 52)
        Me.lblSubtitle.Name = "lblSubtitle"
        Me.lblSubtitle.Text = "보기 전용 · 고치기는 [전담교사 등록] · 홀수줄=계획 짝수줄=실시"
        '
        'lblProperCount
        '
        Me.lblProperCount.AutoSize = False
        Me.lblProperCount.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblProperCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblProperCount.Location = New System.Drawing.Point(936, 0)
        Me.lblProperCount.Name = "lblProperCount"
        Me.lblProperCount.Size = New System.Drawing.Size(410, 58)
        Me.lblProperCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblProperCount.Text = ""
        Me.lblSubtitle.TabIndex = 1
        '
        'btnHwp
        '
        Me.btnHwp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHwp.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnHwp.FlatAppearance.BorderSize = 0
        Me.btnHwp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHwp.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnHwp.ForeColor = System.Drawing.Color.White
        Me.btnHwp.Location = New System.Drawing.Point(942, 24)
        Me.btnHwp.Name = "btnHwp"
        Me.btnHwp.Size = New System.Drawing.Size(116, 36)
        Me.btnHwp.TabIndex = 6
        Me.btnHwp.Text = "한글 출력"
        Me.btnHwp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHwp.UseVisualStyleBackColor = False
        Me.btnHwp.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'cboHakki
        '
        Me.cboHakki.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboHakki.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHakki.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.cboHakki.Location = New System.Drawing.Point(1070, 26)
        Me.cboHakki.Name = "cboHakki"
        Me.cboHakki.Size = New System.Drawing.Size(96, 33)
        Me.cboHakki.TabIndex = 2
        '
        'btnPlanCheck
        '
        Me.btnPlanCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPlanCheck.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(214, Byte), Integer))
        Me.btnPlanCheck.FlatAppearance.BorderSize = 0
        Me.btnPlanCheck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPlanCheck.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnPlanCheck.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(20, Byte), Integer))
        Me.btnPlanCheck.Location = New System.Drawing.Point(1030, 24)
        Me.btnPlanCheck.Name = "btnPlanCheck"
        Me.btnPlanCheck.Size = New System.Drawing.Size(136, 36)
        Me.btnPlanCheck.TabIndex = 12
        Me.btnPlanCheck.Text = "시간표 점검"
        Me.btnPlanCheck.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPlanCheck.UseVisualStyleBackColor = False
        Me.btnPlanCheck.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnRealCount
        '
        Me.btnRealCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRealCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.btnRealCount.FlatAppearance.BorderSize = 0
        Me.btnRealCount.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRealCount.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnRealCount.ForeColor = System.Drawing.Color.White
        Me.btnRealCount.Location = New System.Drawing.Point(1178, 24)
        Me.btnRealCount.Name = "btnRealCount"
        Me.btnRealCount.Size = New System.Drawing.Size(128, 36)
        Me.btnRealCount.TabIndex = 3
        Me.btnRealCount.Text = "실시수 집계"
        Me.btnRealCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRealCount.UseVisualStyleBackColor = False
        Me.btnRealCount.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnLoad
        '
        Me.btnLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLoad.BackColor = System.Drawing.Color.White
        Me.btnLoad.FlatAppearance.BorderSize = 0
        Me.btnLoad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoad.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnLoad.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnLoad.Location = New System.Drawing.Point(1318, 24)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(104, 36)
        Me.btnLoad.TabIndex = 4
        Me.btnLoad.Text = "🔄  조회"
        Me.btnLoad.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnLoad.UseVisualStyleBackColor = False
        Me.btnLoad.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnLoadJeondam
        '
        Me.btnLoadJeondam.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLoadJeondam.BackColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.btnLoadJeondam.FlatAppearance.BorderSize = 0
        Me.btnLoadJeondam.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoadJeondam.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnLoadJeondam.ForeColor = System.Drawing.Color.White
        Me.btnLoadJeondam.Location = New System.Drawing.Point(752, 24)
        Me.btnLoadJeondam.Name = "btnLoadJeondam"
        Me.btnLoadJeondam.Size = New System.Drawing.Size(140, 36)
        Me.btnLoadJeondam.TabIndex = 7
        Me.btnLoadJeondam.Text = "전담 가져오기"
        Me.btnLoadJeondam.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnLoadJeondam.UseVisualStyleBackColor = False
        Me.btnLoadJeondam.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnLoadBigyo
        '
        Me.btnLoadBigyo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLoadBigyo.BackColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.btnLoadBigyo.FlatAppearance.BorderSize = 0
        Me.btnLoadBigyo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoadBigyo.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnLoadBigyo.ForeColor = System.Drawing.Color.White
        Me.btnLoadBigyo.Location = New System.Drawing.Point(904, 24)
        Me.btnLoadBigyo.Name = "btnLoadBigyo"
        Me.btnLoadBigyo.Size = New System.Drawing.Size(150, 36)
        Me.btnLoadBigyo.TabIndex = 8
        Me.btnLoadBigyo.Text = "비교과 가져오기"
        Me.btnLoadBigyo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnLoadBigyo.UseVisualStyleBackColor = False
        Me.btnLoadBigyo.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'gridHost
        '
        Me.gridHost.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.gridHost.Controls.Add(Me.fpAlloc)
        Me.gridHost.Controls.Add(Me.fpHidden)
        Me.gridHost.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridHost.Location = New System.Drawing.Point(0, 82)
        Me.gridHost.Name = "gridHost"
        Me.gridHost.Padding = New System.Windows.Forms.Padding(12, 6, 12, 6)
        Me.gridHost.Size = New System.Drawing.Size(1500, 660)
        Me.gridHost.TabIndex = 1
        '
        'fpAlloc
        '
        Me.fpAlloc.AccessibleDescription = "fpAlloc"
        Me.fpAlloc.BackColor = System.Drawing.Color.White
        Me.fpAlloc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpAlloc.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpAlloc.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpAlloc.Name = "fpAlloc"
        Me.fpAlloc.TabIndex = 0
        Me.fpAlloc_Sheet1.Reset()
        Me.fpAlloc_Sheet1.SheetName = "Sheet1"
        Me.fpAlloc_Sheet1.RowCount = 73
        Me.fpAlloc_Sheet1.ColumnCount = 106
        Me.fpAlloc_Sheet1.FrozenRowCount = 2
        Me.fpAlloc_Sheet1.FrozenColumnCount = 4
        Me.fpAlloc_Sheet1.ColumnHeader.Visible = False
        Me.fpAlloc_Sheet1.RowHeader.Visible = False
        Me.fpAlloc_Sheet1.GrayAreaBackColor = System.Drawing.Color.White
        Me.fpAlloc_Sheet1.DefaultStyle.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.fpAlloc_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpAlloc.Sheets.Clear()
        Me.fpAlloc.Sheets.Add(Me.fpAlloc_Sheet1)
        '
        'fpHidden
        '
        Me.fpHidden.AccessibleDescription = "fpHidden"
        Me.fpHidden.Location = New System.Drawing.Point(-2000, 0)
        Me.fpHidden.Size = New System.Drawing.Size(100, 100)
        Me.fpHidden.Visible = False
        Me.fpHidden.Name = "fpHidden"
        Me.fpHidden.TabIndex = 1
        Me.fpHidden_Sheet1.Reset()
        Me.fpHidden_Sheet1.SheetName = "Sheet1"
        Me.fpHidden_Sheet1.RowCount = 73
        Me.fpHidden_Sheet1.ColumnCount = 106
        Me.fpHidden.Sheets.Clear()
        Me.fpHidden.Sheets.Add(Me.fpHidden_Sheet1)
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.btnSave)
        Me.footerPanel.Controls.Add(Me.lblLastSave)
        Me.footerPanel.Controls.Add(Me.lblStatus)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 742)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1500, 58)
        Me.footerPanel.TabIndex = 2
        '
        'lblStatus
        '
        Me.lblStatus.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.lblStatus.Location = New System.Drawing.Point(22, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(900, 58)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = ""
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLastSave
        '
        Me.lblLastSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLastSave.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblLastSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.lblLastSave.Location = New System.Drawing.Point(930, 0)
        Me.lblLastSave.Name = "lblLastSave"
        Me.lblLastSave.Size = New System.Drawing.Size(416, 58)
        Me.lblLastSave.TabIndex = 2
        Me.lblLastSave.Text = ""
        Me.lblLastSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(1356, 10)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(122, 40)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "💾  저장"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSave.UseVisualStyleBackColor = False
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'JeondamWeeklyAllocForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1620, 1300)
        Me.Controls.Add(Me.gridHost)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "JeondamWeeklyAllocForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "전담 주당 수업시수 배당"
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.gridHost.ResumeLayout(False)
        CType(Me.fpAlloc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpAlloc_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpHidden, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpHidden_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblSubtitle As System.Windows.Forms.Label
    Friend WithEvents lblProperCount As System.Windows.Forms.Label
    Friend WithEvents cboHakki As System.Windows.Forms.ComboBox
    Friend WithEvents btnRealCount As System.Windows.Forms.Button
    Friend WithEvents btnPlanCheck As System.Windows.Forms.Button
    Friend WithEvents btnHwp As System.Windows.Forms.Button
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents btnLoadJeondam As System.Windows.Forms.Button
End Class
End Namespace
