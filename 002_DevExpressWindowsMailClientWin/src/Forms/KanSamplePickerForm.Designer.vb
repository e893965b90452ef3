Namespace Forms
Partial Class KanSamplePickerForm
    Inherits EduXtraForm

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents headerPanel As Panel
    Friend WithEvents headerLabel As Label
    Friend WithEvents lblScope As Label
    Friend WithEvents filterPanel As Panel
    Friend WithEvents lblSido As Label
    Friend WithEvents cboSido As ComboBox
    Friend WithEvents btnSearch As Button
    Friend WithEvents btnRandom5 As Button
    Friend WithEvents lblCount As Label
    Friend WithEvents lstSchools As ListBox
    Friend WithEvents footerPanel As Panel
    Friend WithEvents lblNote As Label
    Friend WithEvents btnOpenSel As Button
    Friend WithEvents btnCloseX As Button

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        headerPanel = New Panel
        headerLabel = New Label
        lblScope = New Label
        filterPanel = New Panel
        lblSido = New Label
        cboSido = New ComboBox
        btnSearch = New Button
        btnRandom5 = New Button
        lblCount = New Label
        lstSchools = New ListBox
        footerPanel = New Panel
        lblNote = New Label
        btnOpenSel = New Button
        btnCloseX = New Button

        headerPanel.SuspendLayout()
        filterPanel.SuspendLayout()
        footerPanel.SuspendLayout()

        SuspendLayout()

        ' — 헤더(학년버전 파란 띠) —
        headerPanel.BackColor = Color.FromArgb(47, 111, 180)
        headerPanel.Controls.Add(headerLabel)
        headerPanel.Controls.Add(lblScope)
        headerPanel.Dock = DockStyle.Top
        headerPanel.Name = "headerPanel"
        headerPanel.Size = New Size(760, 56)

        headerLabel.AutoSize = True
        headerLabel.BackColor = Color.Transparent
        headerLabel.Font = New Font("맑은 고딕", 15F, FontStyle.Bold)
        headerLabel.ForeColor = Color.White
        headerLabel.Location = New Point(18, 12)
        headerLabel.Name = "headerLabel"
        headerLabel.Text = "다른 학교 관련영역 샘플"

        lblScope.AutoSize = True
        lblScope.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblScope.BackColor = Color.Transparent
        lblScope.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        lblScope.ForeColor = Color.FromArgb(224, 240, 252)
        lblScope.Location = New Point(560, 20)
        lblScope.Name = "lblScope"
        lblScope.Text = "0학년 · 전국 공유"

        ' — 필터 패널(파란 톤) —
        filterPanel.BackColor = Color.FromArgb(243, 247, 252)
        filterPanel.Controls.Add(lblSido)
        filterPanel.Controls.Add(cboSido)
        filterPanel.Controls.Add(btnSearch)
        filterPanel.Controls.Add(btnRandom5)
        filterPanel.Controls.Add(lblCount)
        filterPanel.Dock = DockStyle.Top
        filterPanel.Name = "filterPanel"
        filterPanel.Size = New Size(760, 46)

        lblSido.AutoSize = True
        lblSido.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        lblSido.ForeColor = Color.FromArgb(40, 60, 90)
        lblSido.Location = New Point(18, 14)
        lblSido.Name = "lblSido"
        lblSido.Text = "시도"

        cboSido.DropDownStyle = ComboBoxStyle.DropDownList
        cboSido.Font = New Font("맑은 고딕", 9.5F)
        cboSido.Location = New Point(56, 10)
        cboSido.Name = "cboSido"
        cboSido.Size = New Size(110, 25)

        btnSearch.BackColor = Color.FromArgb(47, 111, 180)
        btnSearch.Cursor = Cursors.Hand
        btnSearch.FlatAppearance.BorderSize = 0
        btnSearch.FlatStyle = FlatStyle.Flat
        btnSearch.Font = New Font("맑은 고딕", 9F, FontStyle.Bold)
        btnSearch.ForeColor = Color.White
        btnSearch.Location = New Point(178, 9)
        btnSearch.Name = "btnSearch"
        btnSearch.Size = New Size(70, 28)
        btnSearch.Text = "조회"
        btnSearch.TextAlign = ContentAlignment.MiddleCenter
        btnSearch.UseVisualStyleBackColor = False

        btnRandom5.BackColor = Color.FromArgb(228, 183, 105)
        btnRandom5.Cursor = Cursors.Hand
        btnRandom5.FlatAppearance.BorderSize = 0
        btnRandom5.FlatStyle = FlatStyle.Flat
        btnRandom5.Font = New Font("맑은 고딕", 9F, FontStyle.Bold)
        btnRandom5.ForeColor = Color.White
        btnRandom5.Location = New Point(258, 9)
        btnRandom5.Name = "btnRandom5"
        btnRandom5.Size = New Size(130, 28)
        btnRandom5.Text = "🎲 무작위 5개"
        btnRandom5.TextAlign = ContentAlignment.MiddleCenter
        btnRandom5.UseVisualStyleBackColor = False

        lblCount.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblCount.Font = New Font("맑은 고딕", 9F)
        lblCount.ForeColor = Color.FromArgb(40, 60, 90)
        lblCount.Location = New Point(400, 9)
        lblCount.Name = "lblCount"
        lblCount.Size = New Size(344, 28)
        lblCount.Text = ""
        lblCount.TextAlign = ContentAlignment.MiddleRight

        ' — 학교 목록(번호 + 명칭 + 크기, 다중선택) —
        lstSchools.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lstSchools.BorderStyle = BorderStyle.FixedSingle
        lstSchools.Font = New Font("맑은 고딕", 10F)
        lstSchools.IntegralHeight = False
        lstSchools.ItemHeight = 24
        lstSchools.Location = New Point(16, 112)
        lstSchools.Name = "lstSchools"
        lstSchools.SelectionMode = SelectionMode.MultiExtended
        lstSchools.Size = New Size(728, 492)

        ' — 푸터 —
        footerPanel.BackColor = Color.FromArgb(243, 247, 252)
        footerPanel.Controls.Add(lblNote)
        footerPanel.Controls.Add(btnOpenSel)
        footerPanel.Controls.Add(btnCloseX)
        footerPanel.Dock = DockStyle.Bottom
        footerPanel.Name = "footerPanel"
        footerPanel.Size = New Size(760, 54)

        lblNote.AutoSize = True
        lblNote.Font = New Font("맑은 고딕", 9F)
        lblNote.ForeColor = Color.FromArgb(110, 125, 140)
        lblNote.Location = New Point(16, 18)
        lblNote.Name = "lblNote"
        lblNote.Text = "학교명은 표시하지 않습니다 · 내용은 원본 그대로(읽기전용) 열립니다"

        btnOpenSel.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnOpenSel.BackColor = Color.FromArgb(39, 158, 96)
        btnOpenSel.Cursor = Cursors.Hand
        btnOpenSel.FlatAppearance.BorderSize = 0
        btnOpenSel.FlatStyle = FlatStyle.Flat
        btnOpenSel.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        btnOpenSel.ForeColor = Color.White
        btnOpenSel.Location = New Point(478, 11)
        btnOpenSel.Name = "btnOpenSel"
        btnOpenSel.Size = New Size(166, 32)
        btnOpenSel.Text = "선택한 학교 열기"
        btnOpenSel.TextAlign = ContentAlignment.MiddleCenter
        btnOpenSel.UseVisualStyleBackColor = False

        btnCloseX.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnCloseX.BackColor = Color.FromArgb(47, 111, 180)
        btnCloseX.Cursor = Cursors.Hand
        btnCloseX.FlatAppearance.BorderSize = 0
        btnCloseX.FlatStyle = FlatStyle.Flat
        btnCloseX.Font = New Font("맑은 고딕", 9F, FontStyle.Bold)
        btnCloseX.ForeColor = Color.White
        btnCloseX.Location = New Point(654, 11)
        btnCloseX.Name = "btnCloseX"
        btnCloseX.Size = New Size(90, 32)
        btnCloseX.Text = "닫기"
        btnCloseX.TextAlign = ContentAlignment.MiddleCenter
        btnCloseX.UseVisualStyleBackColor = False

        ' — 폼 —
        AutoScaleMode = AutoScaleMode.None
        BackColor = Color.White
        ClientSize = New Size(760, 664)
        Controls.Add(lstSchools)
        Controls.Add(filterPanel)
        Controls.Add(headerPanel)
        Controls.Add(footerPanel)
        Font = New Font("맑은 고딕", 9F)
        MaximizeBox = False
        MinimizeBox = False
        Name = "KanSamplePickerForm"
        StartPosition = FormStartPosition.CenterParent
        Text = "EASYEDU 교육과정 2026 - 다른 학교 관련영역 샘플"

        headerPanel.ResumeLayout(False)
        headerPanel.PerformLayout()
        filterPanel.ResumeLayout(False)
        filterPanel.PerformLayout()
        footerPanel.ResumeLayout(False)
        footerPanel.PerformLayout()
        ResumeLayout(False)
    End Sub

End Class
End Namespace
