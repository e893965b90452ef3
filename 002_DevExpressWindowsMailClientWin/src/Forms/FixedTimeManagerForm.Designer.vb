Namespace Forms
Partial Class FixedTimeManagerForm
    Inherits EduXtraForm

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer = Nothing

    Friend WithEvents pnlHeader As Panel
    Friend WithEvents lblTitle As Label
    Friend WithEvents lblSub As Label
    Friend WithEvents lblCount As Label
    Friend WithEvents pnlBottom As Panel
    Friend WithEvents btn저장 As Button
    Friend WithEvents btn선택행삭제 As Button
    Friend WithEvents btn닫기 As Button
    Friend WithEvents btn어긋난고정 As Button
    Friend WithEvents btn올해이동 As Button
    Friend WithEvents fp1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents pnlFilter As Panel
    Friend WithEvents lbl학년 As Label
    Friend WithEvents cbo학년 As ComboBox
    Friend WithEvents lbl학기 As Label
    Friend WithEvents cbo학기 As ComboBox
    Friend WithEvents lbl교과 As Label
    Friend WithEvents cbo교과 As ComboBox
    Friend WithEvents lbl조회안내 As Label

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.lblSub = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btn닫기 = New System.Windows.Forms.Button()
        Me.btn어긋난고정 = New System.Windows.Forms.Button()
        Me.btn올해이동 = New System.Windows.Forms.Button()
        Me.btn선택행삭제 = New System.Windows.Forms.Button()
        Me.btn저장 = New System.Windows.Forms.Button()
        Me.fp1 = New FarPoint.Win.Spread.FpSpread()
        Me.pnlFilter = New System.Windows.Forms.Panel()
        Me.lbl학년 = New System.Windows.Forms.Label()
        Me.cbo학년 = New System.Windows.Forms.ComboBox()
        Me.lbl학기 = New System.Windows.Forms.Label()
        Me.cbo학기 = New System.Windows.Forms.ComboBox()
        Me.lbl교과 = New System.Windows.Forms.Label()
        Me.cbo교과 = New System.Windows.Forms.ComboBox()
        Me.lbl조회안내 = New System.Windows.Forms.Label()
        Me.pnlHeader.SuspendLayout()
        Me.pnlFilter.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        CType(Me.fp1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = EasyEduColors.HeaderBg
        Me.pnlHeader.Controls.Add(Me.lblCount)
        Me.pnlHeader.Controls.Add(Me.lblSub)
        Me.pnlHeader.Controls.Add(Me.lblTitle)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(1400, 92)
        Me.pnlHeader.TabIndex = 0
        '
        'lblCount
        '
        Me.lblCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCount.BackColor = System.Drawing.Color.Transparent
        Me.lblCount.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.lblCount.ForeColor = System.Drawing.Color.White
        Me.lblCount.Location = New System.Drawing.Point(1186, 32)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(186, 28)
        Me.lblCount.TabIndex = 2
        Me.lblCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSub
        '
        Me.lblSub.AutoSize = True
        Me.lblSub.BackColor = System.Drawing.Color.Transparent
        Me.lblSub.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblSub.ForeColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.lblSub.Location = New System.Drawing.Point(30, 58)
        Me.lblSub.Name = "lblSub"
        Me.lblSub.Size = New System.Drawing.Size(0, 25)
        Me.lblSub.TabIndex = 1
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(28, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(251, 38)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "고정시간 전체보기"
        '
        'pnlFilter
        '
        Me.pnlFilter.BackColor = System.Drawing.Color.White
        Me.pnlFilter.Controls.Add(Me.lbl조회안내)
        Me.pnlFilter.Controls.Add(Me.cbo교과)
        Me.pnlFilter.Controls.Add(Me.lbl교과)
        Me.pnlFilter.Controls.Add(Me.cbo학기)
        Me.pnlFilter.Controls.Add(Me.lbl학기)
        Me.pnlFilter.Controls.Add(Me.cbo학년)
        Me.pnlFilter.Controls.Add(Me.lbl학년)
        Me.pnlFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFilter.Location = New System.Drawing.Point(0, 92)
        Me.pnlFilter.Name = "pnlFilter"
        Me.pnlFilter.Size = New System.Drawing.Size(1400, 56)
        Me.pnlFilter.TabIndex = 3
        '
        'lbl학년
        '
        Me.lbl학년.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lbl학년.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(84, Byte), Integer))
        Me.lbl학년.Location = New System.Drawing.Point(26, 15)
        Me.lbl학년.Name = "lbl학년"
        Me.lbl학년.Size = New System.Drawing.Size(52, 28)
        Me.lbl학년.TabIndex = 0
        Me.lbl학년.Text = "학년"
        Me.lbl학년.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbo학년
        '
        Me.cbo학년.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo학년.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.cbo학년.Location = New System.Drawing.Point(82, 12)
        Me.cbo학년.Name = "cbo학년"
        Me.cbo학년.Size = New System.Drawing.Size(112, 33)
        Me.cbo학년.TabIndex = 1
        '
        'lbl학기
        '
        Me.lbl학기.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lbl학기.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(84, Byte), Integer))
        Me.lbl학기.Location = New System.Drawing.Point(214, 15)
        Me.lbl학기.Name = "lbl학기"
        Me.lbl학기.Size = New System.Drawing.Size(52, 28)
        Me.lbl학기.TabIndex = 2
        Me.lbl학기.Text = "학기"
        Me.lbl학기.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbo학기
        '
        Me.cbo학기.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo학기.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.cbo학기.Location = New System.Drawing.Point(270, 12)
        Me.cbo학기.Name = "cbo학기"
        Me.cbo학기.Size = New System.Drawing.Size(112, 33)
        Me.cbo학기.TabIndex = 3
        '
        'lbl교과
        '
        Me.lbl교과.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lbl교과.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(84, Byte), Integer))
        Me.lbl교과.Location = New System.Drawing.Point(402, 15)
        Me.lbl교과.Name = "lbl교과"
        Me.lbl교과.Size = New System.Drawing.Size(52, 28)
        Me.lbl교과.TabIndex = 4
        Me.lbl교과.Text = "교과"
        Me.lbl교과.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbo교과
        '
        Me.cbo교과.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo교과.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.cbo교과.Location = New System.Drawing.Point(458, 12)
        Me.cbo교과.Name = "cbo교과"
        Me.cbo교과.Size = New System.Drawing.Size(226, 33)
        Me.cbo교과.TabIndex = 5
        '
        'lbl조회안내
        '
        Me.lbl조회안내.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl조회안내.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lbl조회안내.ForeColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(142, Byte), Integer))
        Me.lbl조회안내.Location = New System.Drawing.Point(716, 15)
        Me.lbl조회안내.Name = "lbl조회안내"
        Me.lbl조회안내.Size = New System.Drawing.Size(656, 28)
        Me.lbl조회안내.TabIndex = 6
        Me.lbl조회안내.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.pnlBottom.Controls.Add(Me.btn닫기)
        Me.pnlBottom.Controls.Add(Me.btn어긋난고정)
        Me.pnlBottom.Controls.Add(Me.btn올해이동)
        Me.pnlBottom.Controls.Add(Me.btn선택행삭제)
        Me.pnlBottom.Controls.Add(Me.btn저장)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 842)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(1400, 58)
        Me.pnlBottom.TabIndex = 2
        '
        'btn닫기
        '
        Me.btn닫기.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn닫기.BackColor = System.Drawing.Color.White
        Me.btn닫기.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn닫기.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btn닫기.FlatAppearance.BorderSize = 1
        Me.btn닫기.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn닫기.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.btn닫기.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btn닫기.Location = New System.Drawing.Point(1256, 9)
        Me.btn닫기.Name = "btn닫기"
        Me.btn닫기.Size = New System.Drawing.Size(120, 40)
        Me.btn닫기.TabIndex = 2
        Me.btn닫기.Text = "닫기"
        Me.btn닫기.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn닫기.UseVisualStyleBackColor = False
        '
        'btn어긋난고정
        '
        Me.btn어긋난고정.BackColor = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.btn어긋난고정.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn어긋난고정.FlatAppearance.BorderSize = 0
        Me.btn어긋난고정.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn어긋난고정.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.btn어긋난고정.ForeColor = System.Drawing.Color.White
        Me.btn어긋난고정.Location = New System.Drawing.Point(332, 9)
        Me.btn어긋난고정.Name = "btn어긋난고정"
        Me.btn어긋난고정.Size = New System.Drawing.Size(214, 40)
        Me.btn어긋난고정.TabIndex = 3
        Me.btn어긋난고정.Text = "어긋난 고정 정리"
        Me.btn어긋난고정.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn어긋난고정.UseVisualStyleBackColor = False
        Me.btn어긋난고정.Visible = False
        '
        'btn올해이동
        '
        Me.btn올해이동.BackColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(87, Byte), Integer))
        Me.btn올해이동.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn올해이동.FlatAppearance.BorderSize = 0
        Me.btn올해이동.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn올해이동.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.btn올해이동.ForeColor = System.Drawing.Color.White
        Me.btn올해이동.Location = New System.Drawing.Point(560, 9)
        Me.btn올해이동.Name = "btn올해이동"
        Me.btn올해이동.Size = New System.Drawing.Size(190, 40)
        Me.btn올해이동.TabIndex = 4
        Me.btn올해이동.Text = "올해 날짜로 옮기기"
        Me.btn올해이동.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn올해이동.UseVisualStyleBackColor = False
        Me.btn올해이동.Visible = False
        '
        'btn선택행삭제
        '
        Me.btn선택행삭제.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btn선택행삭제.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn선택행삭제.FlatAppearance.BorderSize = 0
        Me.btn선택행삭제.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn선택행삭제.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.btn선택행삭제.ForeColor = System.Drawing.Color.White
        Me.btn선택행삭제.Location = New System.Drawing.Point(168, 9)
        Me.btn선택행삭제.Name = "btn선택행삭제"
        Me.btn선택행삭제.Size = New System.Drawing.Size(150, 40)
        Me.btn선택행삭제.TabIndex = 1
        Me.btn선택행삭제.Text = "고정 해제"
        Me.btn선택행삭제.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn선택행삭제.UseVisualStyleBackColor = False
        '
        'btn저장
        '
        Me.btn저장.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btn저장.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn저장.FlatAppearance.BorderSize = 0
        Me.btn저장.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn저장.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.btn저장.ForeColor = System.Drawing.Color.White
        Me.btn저장.Location = New System.Drawing.Point(24, 9)
        Me.btn저장.Name = "btn저장"
        Me.btn저장.Size = New System.Drawing.Size(130, 40)
        Me.btn저장.TabIndex = 0
        Me.btn저장.Text = "저장"
        Me.btn저장.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn저장.UseVisualStyleBackColor = False
        '
        'fp1
        '
        Me.fp1.AccessibleDescription = "fp1, Sheet1, Row 0, Column 0"
        Me.fp1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fp1.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.fp1.HorizontalScrollBar.Name = ""
        Me.fp1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fp1.Location = New System.Drawing.Point(0, 92)
        Me.fp1.MessageBoxCaption = "Spread"
        Me.fp1.Name = "fp1"
        Me.fp1.Size = New System.Drawing.Size(1400, 750)
        Me.fp1.TabIndex = 1
        Me.fp1.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.fp1.VerticalScrollBar.Name = ""
        Me.fp1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'FixedTimeManagerForm
        '
        Me.Appearance.Options.UseFont = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1400, 900)
        Me.Controls.Add(Me.fp1)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlFilter)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(900, 560)
        Me.Name = "FixedTimeManagerForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "고정시간 관리"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        Me.pnlFilter.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        CType(Me.fp1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
