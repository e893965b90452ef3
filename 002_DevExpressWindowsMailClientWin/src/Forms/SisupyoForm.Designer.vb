Namespace Forms
    Partial Class SisupyoForm
        Inherits DevExpress.WindowsMailClient.Win.Forms.EduXtraForm

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend WithEvents headerPanel As System.Windows.Forms.Panel
        Friend WithEvents headerLabel As System.Windows.Forms.Label
        Friend WithEvents cboGrade As System.Windows.Forms.ComboBox
        Friend WithEvents cboClass As System.Windows.Forms.ComboBox
        Friend WithEvents btn1Hakki As System.Windows.Forms.Button
        Friend WithEvents btn2Hakki As System.Windows.Forms.Button
        Friend WithEvents btnPrint As System.Windows.Forms.Button
        Friend WithEvents btnClose As System.Windows.Forms.Button
        Friend WithEvents footerPanel As System.Windows.Forms.Panel
        Friend WithEvents footerLabel As System.Windows.Forms.Label
        Friend WithEvents infoLabel As System.Windows.Forms.Label
        Friend WithEvents fpSpread1 As FarPoint.Win.Spread.FpSpread
        Friend WithEvents fpSpread2 As FarPoint.Win.Spread.FpSpread
        Friend WithEvents fpHelper As FarPoint.Win.Spread.FpSpread

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.headerPanel = New System.Windows.Forms.Panel()
            Me.btnClose = New System.Windows.Forms.Button()
            Me.btnPrint = New System.Windows.Forms.Button()
            Me.btn2Hakki = New System.Windows.Forms.Button()
            Me.btn1Hakki = New System.Windows.Forms.Button()
            Me.cboGrade = New System.Windows.Forms.ComboBox()
            Me.cboClass = New System.Windows.Forms.ComboBox()
            Me.headerLabel = New System.Windows.Forms.Label()
            Me.footerPanel = New System.Windows.Forms.Panel()
            Me.footerLabel = New System.Windows.Forms.Label()
            Me.infoLabel = New System.Windows.Forms.Label()
            Me.fpSpread1 = New FarPoint.Win.Spread.FpSpread()
            Me.fpSpread2 = New FarPoint.Win.Spread.FpSpread()
            Me.fpHelper = New FarPoint.Win.Spread.FpSpread()
            Me.headerPanel.SuspendLayout()
            Me.footerPanel.SuspendLayout()
            CType(Me.fpSpread1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.fpSpread2, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.fpHelper, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'headerPanel
            '
            Me.headerPanel.BackColor = EasyEduColors.HeaderBg
            Me.headerPanel.Controls.Add(Me.btnClose)
            Me.headerPanel.Controls.Add(Me.btnPrint)
            Me.headerPanel.Controls.Add(Me.btn2Hakki)
            Me.headerPanel.Controls.Add(Me.btn1Hakki)
            Me.headerPanel.Controls.Add(Me.cboGrade)
            Me.headerPanel.Controls.Add(Me.cboClass)
            Me.headerPanel.Controls.Add(Me.headerLabel)
            Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.headerPanel.Location = New System.Drawing.Point(0, 0)
            Me.headerPanel.Name = "headerPanel"
            Me.headerPanel.Size = New System.Drawing.Size(2104, 62)
            Me.headerPanel.TabIndex = 0
            '
            'btnClose
            '
            Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(200, Byte), Integer))
            Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnClose.FlatAppearance.BorderSize = 0
            Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.btnClose.ForeColor = System.Drawing.Color.White
            Me.btnClose.Location = New System.Drawing.Point(2018, 16)
            Me.btnClose.Name = "btnClose"
            Me.btnClose.Size = New System.Drawing.Size(70, 30)
            Me.btnClose.TabIndex = 7
            Me.btnClose.Text = "닫기"
            Me.btnClose.UseVisualStyleBackColor = False
            '
            'btnPrint
            '
            Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnPrint.BackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(200, Byte), Integer))
            Me.btnPrint.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnPrint.FlatAppearance.BorderSize = 0
            Me.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnPrint.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.btnPrint.ForeColor = System.Drawing.Color.White
            Me.btnPrint.Location = New System.Drawing.Point(1940, 16)
            Me.btnPrint.Name = "btnPrint"
            Me.btnPrint.Size = New System.Drawing.Size(70, 30)
            Me.btnPrint.TabIndex = 6
            Me.btnPrint.Text = "인쇄"
            Me.btnPrint.UseVisualStyleBackColor = False
            '
            'btn2Hakki
            '
            Me.btn2Hakki.BackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(200, Byte), Integer))
            Me.btn2Hakki.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btn2Hakki.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(200, Byte), Integer))
            Me.btn2Hakki.FlatAppearance.BorderSize = 0
            Me.btn2Hakki.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btn2Hakki.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
            Me.btn2Hakki.ForeColor = System.Drawing.Color.White
            Me.btn2Hakki.Location = New System.Drawing.Point(502, 14)
            Me.btn2Hakki.Name = "btn2Hakki"
            Me.btn2Hakki.Size = New System.Drawing.Size(72, 34)
            Me.btn2Hakki.TabIndex = 5
            Me.btn2Hakki.Text = "2학기"
            Me.btn2Hakki.UseVisualStyleBackColor = False
            Me.btn2Hakki.Visible = False
            '
            'btn1Hakki
            '
            Me.btn1Hakki.BackColor = System.Drawing.Color.White
            Me.btn1Hakki.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btn1Hakki.FlatAppearance.BorderColor = System.Drawing.Color.White
            Me.btn1Hakki.FlatAppearance.BorderSize = 0
            Me.btn1Hakki.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btn1Hakki.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.btn1Hakki.ForeColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(178, Byte), Integer), CType(CType(227, Byte), Integer))
            Me.btn1Hakki.Location = New System.Drawing.Point(424, 14)
            Me.btn1Hakki.Name = "btn1Hakki"
            Me.btn1Hakki.Size = New System.Drawing.Size(72, 34)
            Me.btn1Hakki.TabIndex = 4
            Me.btn1Hakki.Text = "1학기"
            Me.btn1Hakki.UseVisualStyleBackColor = False
            Me.btn1Hakki.Visible = False
            '
            'cboGrade
            '
            Me.cboGrade.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboGrade.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
            Me.cboGrade.FormattingEnabled = True
            Me.cboGrade.Location = New System.Drawing.Point(1778, 15)
            Me.cboGrade.Name = "cboGrade"
            Me.cboGrade.Size = New System.Drawing.Size(85, 36)
            Me.cboGrade.TabIndex = 1
            Me.cboGrade.Visible = False
            '
            'cboClass
            '
            Me.cboClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboClass.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
            Me.cboClass.FormattingEnabled = True
            Me.cboClass.Location = New System.Drawing.Point(1692, 15)
            Me.cboClass.Name = "cboClass"
            Me.cboClass.Size = New System.Drawing.Size(80, 36)
            Me.cboClass.TabIndex = 2
            Me.cboClass.Visible = False
            '
            'headerLabel
            '
            Me.headerLabel.BackColor = System.Drawing.Color.Transparent
            Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
            Me.headerLabel.ForeColor = System.Drawing.Color.White
            Me.headerLabel.Location = New System.Drawing.Point(37, 0)
            Me.headerLabel.Name = "headerLabel"
            Me.headerLabel.Size = New System.Drawing.Size(300, 62)
            Me.headerLabel.TabIndex = 0
            Me.headerLabel.Text = "종합시수표"
            Me.headerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'footerPanel
            '
            Me.footerPanel.BackColor = EasyEduColors.FooterBg
            Me.footerPanel.Controls.Add(Me.footerLabel)
            Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.footerPanel.Location = New System.Drawing.Point(0, 1341)
            Me.footerPanel.Name = "footerPanel"
            Me.footerPanel.Size = New System.Drawing.Size(2104, 30)
            Me.footerPanel.TabIndex = 1
            '
            'footerLabel
            '
            Me.footerLabel.BackColor = System.Drawing.Color.Transparent
            Me.footerLabel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.footerLabel.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
            Me.footerLabel.ForeColor = EasyEduColors.FooterText
            Me.footerLabel.Location = New System.Drawing.Point(0, 0)
            Me.footerLabel.Name = "footerLabel"
            Me.footerLabel.Size = New System.Drawing.Size(2104, 30)
            Me.footerLabel.TabIndex = 0
            Me.footerLabel.Text = "  EASYEDU 교육과정 2026  |  3학년 1반"
            Me.footerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'infoLabel
            '
            Me.infoLabel.BackColor = EasyEduColors.FilterBg
            Me.infoLabel.Dock = System.Windows.Forms.DockStyle.Top
            Me.infoLabel.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.infoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(130, Byte), Integer))
            Me.infoLabel.Location = New System.Drawing.Point(0, 90)
            Me.infoLabel.Name = "infoLabel"
            Me.infoLabel.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
            Me.infoLabel.Size = New System.Drawing.Size(2104, 36)
            Me.infoLabel.TabIndex = 2
            Me.infoLabel.Text = "3학년 1반 · 1학기"
            Me.infoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'fpSpread1
            '
            Me.fpSpread1.AccessibleDescription = ""
            Me.fpSpread1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.fpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            Me.fpSpread1.Location = New System.Drawing.Point(0, 122)
            Me.fpSpread1.Name = "fpSpread1"
            Me.fpSpread1.Size = New System.Drawing.Size(2104, 1213)
            Me.fpSpread1.TabIndex = 3
            Me.fpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            '
            'fpSpread2
            '
            Me.fpSpread2.AccessibleDescription = ""
            Me.fpSpread2.Dock = System.Windows.Forms.DockStyle.Fill
            Me.fpSpread2.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            Me.fpSpread2.Location = New System.Drawing.Point(0, 122)
            Me.fpSpread2.Name = "fpSpread2"
            Me.fpSpread2.Size = New System.Drawing.Size(2104, 1213)
            Me.fpSpread2.TabIndex = 4
            Me.fpSpread2.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            Me.fpSpread2.Visible = False
            '
            'fpHelper
            '
            Me.fpHelper.AccessibleDescription = ""
            Me.fpHelper.Location = New System.Drawing.Point(0, 0)
            Me.fpHelper.Name = "fpHelper"
            Me.fpHelper.Size = New System.Drawing.Size(0, 0)
            Me.fpHelper.TabIndex = 5
            Me.fpHelper.Visible = False
            '
            'SisupyoForm
            '
            Me.Appearance.Options.UseFont = True
            Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 25.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
            Me.ClientSize = New System.Drawing.Size(2104, 1371)
            Me.Controls.Add(Me.fpSpread1)
            Me.Controls.Add(Me.fpSpread2)
            Me.Controls.Add(Me.fpHelper)
            Me.Controls.Add(Me.infoLabel)
            Me.Controls.Add(Me.footerPanel)
            Me.Controls.Add(Me.headerPanel)
            Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.Name = "SisupyoForm"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "EASYEDU 교육과정 2026 - 종합시수표"
            Me.headerPanel.ResumeLayout(False)
            Me.footerPanel.ResumeLayout(False)
            CType(Me.fpSpread1, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.fpSpread2, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.fpHelper, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
