Namespace Forms
Partial Class GonghyuForm
    Inherits EduXtraForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart9()
        Me.fpGonghyu_Sheet1.Rows.Get(95).BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.fpGonghyu_Sheet1.Rows.Get(95).Height = 50.0!
        Me.fpGonghyu_Sheet1.Rows.Get(96).BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.fpGonghyu_Sheet1.Rows.Get(96).Height = 50.0!
        Me.fpGonghyu_Sheet1.Rows.Get(97).BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.fpGonghyu_Sheet1.Rows.Get(97).Height = 50.0!
        Me.fpGonghyu_Sheet1.Rows.Get(98).BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.fpGonghyu_Sheet1.Rows.Get(98).Height = 50.0!
        Me.fpGonghyu_Sheet1.Rows.Get(99).BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.fpGonghyu_Sheet1.Rows.Get(99).Height = 50.0!
        Me.fpGonghyu_Sheet1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(183, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.fpGonghyu_Sheet1.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        CType(Me.fpGonghyu_Sheet1.SheetCornerStyle, GrapeCity.Spreadsheet.Win.BaseStyleInfo).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.fpGonghyu_Sheet1.SheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        CType(Me.fpGonghyu_Sheet1.SheetCornerStyle, GrapeCity.Spreadsheet.Win.BaseStyleInfo).Locked = False
        Me.fpGonghyu_Sheet1.SheetCornerStyle.Parent = "CornerDefaultEnhanced"
        Me.fpGonghyu_Sheet1.SheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.fpGonghyu_Sheet1.VerticalGridLine = New FarPoint.Win.Spread.GridLine(CType(2, FarPoint.Win.Spread.GridLineType))
        Me.fpGonghyu_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'toolbarPanel
        '
        Me.toolbarPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.toolbarPanel.Controls.Add(Me.btnClose)
        Me.toolbarPanel.Controls.Add(Me.btnSave)
        Me.toolbarPanel.Controls.Add(Me.btnInsert)
        Me.toolbarPanel.Controls.Add(Me.btnDelete)
        Me.toolbarPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.toolbarPanel.Location = New System.Drawing.Point(0, 1061)
        Me.toolbarPanel.Name = "toolbarPanel"
        Me.toolbarPanel.Size = New System.Drawing.Size(1382, 44)
        Me.toolbarPanel.TabIndex = 5
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(1282, 7)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(88, 30)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "닫기"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(1162, 7)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(110, 30)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "저장"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnShareLive
        '
        Me.btnShareLive.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnShareLive.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnShareLive.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnShareLive.FlatAppearance.BorderSize = 0
        Me.btnShareLive.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShareLive.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnShareLive.ForeColor = System.Drawing.Color.White
        Me.btnShareLive.Location = New System.Drawing.Point(12, 7)
        Me.btnShareLive.Name = "btnShareLive"
        Me.btnShareLive.Size = New System.Drawing.Size(240, 30)
        Me.btnShareLive.TabIndex = 9
        Me.btnShareLive.Text = "학교 전체 실시간 반영"
        Me.btnShareLive.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnShareLive.UseVisualStyleBackColor = False
        '
        'btnInsert
        '
        Me.btnInsert.BackColor = System.Drawing.Color.FromArgb(CType(CType(92, Byte), Integer), CType(CType(184, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.btnInsert.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnInsert.FlatAppearance.BorderSize = 0
        Me.btnInsert.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInsert.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnInsert.ForeColor = System.Drawing.Color.White
        Me.btnInsert.Location = New System.Drawing.Point(12, 7)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.Size = New System.Drawing.Size(100, 30)
        Me.btnInsert.TabIndex = 0
        Me.btnInsert.Text = "행삽입"
        Me.btnInsert.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.btnDelete.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDelete.FlatAppearance.BorderSize = 0
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelete.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnDelete.ForeColor = System.Drawing.Color.White
        Me.btnDelete.Location = New System.Drawing.Point(120, 7)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(100, 30)
        Me.btnDelete.TabIndex = 1
        Me.btnDelete.Text = "행삭제"
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.lblShortcut)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 1105)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1382, 30)
        Me.footerPanel.TabIndex = 2
        '
        'lblShortcut
        '
        Me.lblShortcut.BackColor = System.Drawing.Color.Transparent
        Me.lblShortcut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblShortcut.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblShortcut.ForeColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblShortcut.Location = New System.Drawing.Point(0, 0)
        Me.lblShortcut.Name = "lblShortcut"
        Me.lblShortcut.Padding = New System.Windows.Forms.Padding(28, 0, 28, 0)
        Me.lblShortcut.Size = New System.Drawing.Size(1382, 30)
        Me.lblShortcut.TabIndex = 0
        Me.lblShortcut.Text = "⌨  복사: Ctrl+C       붙여넣기: Ctrl+V       날짜 더블클릭: 달력 열기"
        Me.lblShortcut.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mainPanel
        '
        Me.mainPanel.BackColor = System.Drawing.Color.White
        Me.mainPanel.Controls.Add(Me.fpGonghyu)
        Me.mainPanel.Controls.Add(Me.pnlSummary)
        Me.mainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainPanel.Location = New System.Drawing.Point(0, 193)
        Me.mainPanel.Name = "mainPanel"
        Me.mainPanel.Padding = New System.Windows.Forms.Padding(28, 22, 28, 14)
        Me.mainPanel.Size = New System.Drawing.Size(1382, 868)
        Me.mainPanel.TabIndex = 10
        '
        'pnlSummary
        '
        Me.pnlSummary.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.pnlSummary.Controls.Add(Me.lblHduHeader)
        Me.pnlSummary.Controls.Add(Me.lblHduSep1)
        Me.pnlSummary.Controls.Add(Me.lblHdu1Title)
        Me.pnlSummary.Controls.Add(Me.lblSem1Count)
        Me.pnlSummary.Controls.Add(Me.lblHdu2Title)
        Me.pnlSummary.Controls.Add(Me.lblSem2Count)
        Me.pnlSummary.Controls.Add(Me.lblHduSep2)
        Me.pnlSummary.Controls.Add(Me.lblHduTotalTitle)
        Me.pnlSummary.Controls.Add(Me.lblTotalCount)
        Me.pnlSummary.Controls.Add(Me.lblHduNote)
        Me.pnlSummary.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlSummary.Location = New System.Drawing.Point(1174, 22)
        Me.pnlSummary.Name = "pnlSummary"
        Me.pnlSummary.Padding = New System.Windows.Forms.Padding(10, 12, 10, 10)
        Me.pnlSummary.Size = New System.Drawing.Size(180, 832)
        Me.pnlSummary.TabIndex = 99
        '
        'lblHduHeader
        '
        Me.lblHduHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblHduHeader.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblHduHeader.ForeColor = System.Drawing.Color.White
        Me.lblHduHeader.Location = New System.Drawing.Point(16, 22)
        Me.lblHduHeader.Name = "lblHduHeader"
        Me.lblHduHeader.Size = New System.Drawing.Size(148, 32)
        Me.lblHduHeader.TabIndex = 0
        Me.lblHduHeader.Text = "휴 일 수"
        Me.lblHduHeader.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHduSep1
        '
        Me.lblHduSep1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHduSep1.Location = New System.Drawing.Point(20, 66)
        Me.lblHduSep1.Name = "lblHduSep1"
        Me.lblHduSep1.Size = New System.Drawing.Size(140, 2)
        Me.lblHduSep1.TabIndex = 1
        '
        'lblHdu1Title
        '
        Me.lblHdu1Title.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblHdu1Title.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.lblHdu1Title.Location = New System.Drawing.Point(10, 78)
        Me.lblHdu1Title.Name = "lblHdu1Title"
        Me.lblHdu1Title.Size = New System.Drawing.Size(160, 22)
        Me.lblHdu1Title.TabIndex = 2
        Me.lblHdu1Title.Text = "1학기 휴일수"
        Me.lblHdu1Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSem1Count
        '
        Me.lblSem1Count.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.lblSem1Count.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblSem1Count.Location = New System.Drawing.Point(16, 102)
        Me.lblSem1Count.Name = "lblSem1Count"
        Me.lblSem1Count.Size = New System.Drawing.Size(148, 34)
        Me.lblSem1Count.TabIndex = 3
        Me.lblSem1Count.Text = "0"
        Me.lblSem1Count.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHdu2Title
        '
        Me.lblHdu2Title.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblHdu2Title.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.lblHdu2Title.Location = New System.Drawing.Point(10, 148)
        Me.lblHdu2Title.Name = "lblHdu2Title"
        Me.lblHdu2Title.Size = New System.Drawing.Size(160, 22)
        Me.lblHdu2Title.TabIndex = 4
        Me.lblHdu2Title.Text = "2학기 휴일수"
        Me.lblHdu2Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSem2Count
        '
        Me.lblSem2Count.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.lblSem2Count.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblSem2Count.Location = New System.Drawing.Point(16, 172)
        Me.lblSem2Count.Name = "lblSem2Count"
        Me.lblSem2Count.Size = New System.Drawing.Size(148, 34)
        Me.lblSem2Count.TabIndex = 5
        Me.lblSem2Count.Text = "0"
        Me.lblSem2Count.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHduSep2
        '
        Me.lblHduSep2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHduSep2.Location = New System.Drawing.Point(20, 218)
        Me.lblHduSep2.Name = "lblHduSep2"
        Me.lblHduSep2.Size = New System.Drawing.Size(140, 2)
        Me.lblHduSep2.TabIndex = 6
        '
        'lblHduTotalTitle
        '
        Me.lblHduTotalTitle.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblHduTotalTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.lblHduTotalTitle.Location = New System.Drawing.Point(10, 230)
        Me.lblHduTotalTitle.Name = "lblHduTotalTitle"
        Me.lblHduTotalTitle.Size = New System.Drawing.Size(160, 22)
        Me.lblHduTotalTitle.TabIndex = 7
        Me.lblHduTotalTitle.Text = "합계 (1+2학기)"
        Me.lblHduTotalTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTotalCount
        '
        Me.lblTotalCount.Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.lblTotalCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblTotalCount.Location = New System.Drawing.Point(16, 259)
        Me.lblTotalCount.Name = "lblTotalCount"
        Me.lblTotalCount.Size = New System.Drawing.Size(148, 40)
        Me.lblTotalCount.TabIndex = 8
        Me.lblTotalCount.Text = "0"
        Me.lblTotalCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHduNote
        '
        Me.lblHduNote.Font = New System.Drawing.Font("맑은 고딕", 8.0!)
        Me.lblHduNote.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.lblHduNote.Location = New System.Drawing.Point(16, 307)
        Me.lblHduNote.Name = "lblHduNote"
        Me.lblHduNote.Size = New System.Drawing.Size(148, 20)
        Me.lblHduNote.TabIndex = 9
        Me.lblHduNote.Text = "(토,일,방학 제외)"
        Me.lblHduNote.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GonghyuForm
        '
        Me.Appearance.Options.UseFont = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1150, 860)
        Me.Controls.Add(Me.mainPanel)
        Me.Controls.Add(Me.pnlVacation)
        Me.Controls.Add(Me.filterPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Controls.Add(Me.toolbarPanel)
        Me.Controls.Add(Me.footerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(600, 500)
        Me.Name = "GonghyuForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "공휴일등록수정"
        Me.headerPanel.ResumeLayout(False)
        Me.filterPanel.ResumeLayout(False)
        Me.pnlVacation.ResumeLayout(False)
        Me.pnlVacation.PerformLayout()
        CType(Me.deStartDate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.deStartDate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.deEndDate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.deEndDate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVacName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpGonghyu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpGonghyu_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.toolbarPanel.ResumeLayout(False)
        Me.footerPanel.ResumeLayout(False)
        Me.mainPanel.ResumeLayout(False)
        Me.pnlSummary.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
