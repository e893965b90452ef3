Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class HaksaMenuForm
    Inherits EduXtraForm

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents headerPanel As Panel
    Friend WithEvents headerLabel As Label
    Friend WithEvents flpMenu As FlowLayoutPanel
    Friend WithEvents footerPanel As Panel
    Friend WithEvents btnClose As Button
    Friend WithEvents btnHaksa As Button
    Friend WithEvents btnGonghyu As Button
    Friend WithEvents btnSisu As Button
    Friend WithEvents btnRelated As Button
    Friend WithEvents btnSchoolHangsa As Button
    Friend WithEvents btnBigyo As Button
    Friend WithEvents btnSchoolClass As Button
    Friend WithEvents btnShare As Button
    Friend WithEvents btnJeondamSisu As Button
    Friend WithEvents btnTuk As Button
    Friend WithEvents btnDept As Button
    Friend WithEvents btnTextbook As Button
    Friend WithEvents btnYaksok As Button

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    'Windows Form 디자이너를 사용하여 수정할 수 있습니다.
    '코드 편집기에서는 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.flpMenu = New System.Windows.Forms.FlowLayoutPanel()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnHaksa = New System.Windows.Forms.Button()
        Me.btnGonghyu = New System.Windows.Forms.Button()
        Me.btnSisu = New System.Windows.Forms.Button()
        Me.btnRelated = New System.Windows.Forms.Button()
        Me.btnSchoolHangsa = New System.Windows.Forms.Button()
        Me.btnBigyo = New System.Windows.Forms.Button()
        Me.btnSchoolClass = New System.Windows.Forms.Button()
        Me.btnShare = New System.Windows.Forms.Button()
        Me.btnJeondamSisu = New System.Windows.Forms.Button()
        Me.btnTuk = New System.Windows.Forms.Button()
        Me.btnDept = New System.Windows.Forms.Button()
        Me.btnTextbook = New System.Windows.Forms.Button()
        Me.btnYaksok = New System.Windows.Forms.Button()
        Me.headerPanel.SuspendLayout()
        Me.flpMenu.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(950, 62)
        '
        'headerLabel
        '
        Me.headerLabel.AutoSize = True
        Me.headerLabel.BackColor = System.Drawing.Color.Transparent
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 15.0!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(20, 14)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Text = "학년초 설정"
        '
        'flpMenu
        '
        Me.flpMenu.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.flpMenu.Controls.Add(Me.btnHaksa)
        Me.flpMenu.Controls.Add(Me.btnGonghyu)
        Me.flpMenu.Controls.Add(Me.btnSchoolClass)
        Me.flpMenu.Controls.Add(Me.btnTextbook)
        Me.flpMenu.Controls.Add(Me.btnSisu)
        Me.flpMenu.Controls.Add(Me.btnYaksok)
        Me.flpMenu.Controls.Add(Me.btnSchoolHangsa)
        Me.flpMenu.Controls.Add(Me.btnTuk)
        Me.flpMenu.Controls.Add(Me.btnRelated)
        Me.flpMenu.Controls.Add(Me.btnDept)
        Me.flpMenu.Controls.Add(Me.btnShare)
        Me.flpMenu.Controls.Add(Me.btnJeondamSisu)
        Me.flpMenu.Controls.Add(Me.btnBigyo)
        Me.flpMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpMenu.Name = "flpMenu"
        Me.flpMenu.Padding = New System.Windows.Forms.Padding(24, 20, 24, 8)
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.btnClose)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(950, 52)
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(826, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 34)
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnHaksa
        '
        Me.btnHaksa.Name = "btnHaksa"
        Me.btnHaksa.Text = "① 학사일정 수립"
        '
        'btnGonghyu
        '
        Me.btnGonghyu.Name = "btnGonghyu"
        Me.btnGonghyu.Text = "공휴일 등록"
        '
        'btnSisu
        '
        Me.btnSisu.Name = "btnSisu"
        Me.btnSisu.Text = "② 교육과정 시간배당"
        '
        'btnRelated
        '
        Me.btnRelated.Name = "btnRelated"
        Me.btnRelated.Text = "⑤ 관련영역 편성"
        '
        'btnSchoolHangsa
        '
        Me.btnSchoolHangsa.Name = "btnSchoolHangsa"
        Me.btnSchoolHangsa.Text = "⑥ 학교전체행사"
        '
        'btnBigyo
        '
        Me.btnBigyo.Name = "btnBigyo"
        Me.btnBigyo.Text = "⑨ 비교과 수업현황"
        '
        'btnSchoolClass
        '
        Me.btnSchoolClass.Name = "btnSchoolClass"
        Me.btnSchoolClass.Text = "③ 전체학반/전담/비교과 편성"
        '
        'btnShare
        '
        Me.btnShare.Name = "btnShare"
        Me.btnShare.Text = "학교 전체 공유"
        '
        'btnJeondamSisu
        '
        Me.btnJeondamSisu.Name = "btnJeondamSisu"
        Me.btnJeondamSisu.Text = "전담·담임 주당시간배당"
        '
        'btnTuk
        '
        Me.btnTuk.Name = "btnTuk"
        Me.btnTuk.Text = "⑦ 특별실 / 전담 / 비교과 설정"
        '
        'btnDept
        '
        Me.btnDept.Name = "btnDept"
        Me.btnDept.Text = "④ 업무부서 설정"
        '
        'btnTextbook
        '
        Me.btnTextbook.Name = "btnTextbook"
        Me.btnTextbook.Text = "⑧ 검인정 선택"
        '
        'btnYaksok
        '
        Me.btnYaksok.Name = "btnYaksok"
        Me.btnYaksok.Text = "시간배당 기본설정"
        '
        'HaksaMenuForm
        '
        Me.Appearance.Options.UseFont = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(772, 612)
        Me.Controls.Add(Me.flpMenu)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "HaksaMenuForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EASYEDU 교육과정 2026 - 학년초 설정"
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.flpMenu.ResumeLayout(False)
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
