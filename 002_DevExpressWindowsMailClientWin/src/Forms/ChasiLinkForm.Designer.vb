Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors


Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ChasiLinkForm
    Inherits EduXtraForm

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.lblGrade = New System.Windows.Forms.Label()
        Me.cboGrade = New System.Windows.Forms.ComboBox()
        Me.lblHakki = New System.Windows.Forms.Label()
        Me.cboHakki = New System.Windows.Forms.ComboBox()
        Me.lblSubject = New System.Windows.Forms.Label()
        Me.cboSubject = New System.Windows.Forms.ComboBox()
        Me.lblPub = New System.Windows.Forms.Label()
        Me.cboPub = New System.Windows.Forms.ComboBox()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.btnImportOld = New System.Windows.Forms.Button()
        Me.btnOpen = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.dgv = New System.Windows.Forms.DataGridView()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.pnlTop.SuspendLayout()
        CType(Me.dgv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.pnlTop.Controls.Add(Me.lblGrade)
        Me.pnlTop.Controls.Add(Me.cboGrade)
        Me.pnlTop.Controls.Add(Me.lblHakki)
        Me.pnlTop.Controls.Add(Me.cboHakki)
        Me.pnlTop.Controls.Add(Me.lblSubject)
        Me.pnlTop.Controls.Add(Me.cboSubject)
        Me.pnlTop.Controls.Add(Me.lblPub)
        Me.pnlTop.Controls.Add(Me.cboPub)
        Me.pnlTop.Controls.Add(Me.btnLoad)
        Me.pnlTop.Controls.Add(Me.btnImportOld)
        Me.pnlTop.Controls.Add(Me.btnOpen)
        Me.pnlTop.Controls.Add(Me.btnSave)
        Me.pnlTop.Controls.Add(Me.btnClose)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(1200, 48)
        '
        'lblGrade
        '
        Me.lblGrade.AutoSize = True
        Me.lblGrade.Location = New System.Drawing.Point(12, 15)
        Me.lblGrade.Name = "lblGrade"
        Me.lblGrade.Text = "학년"
        '
        'cboGrade
        '
        Me.cboGrade.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGrade.Location = New System.Drawing.Point(48, 11)
        Me.cboGrade.Name = "cboGrade"
        Me.cboGrade.Size = New System.Drawing.Size(60, 25)
        '
        'lblHakki
        '
        Me.lblHakki.AutoSize = True
        Me.lblHakki.Location = New System.Drawing.Point(120, 15)
        Me.lblHakki.Name = "lblHakki"
        Me.lblHakki.Text = "학기"
        '
        'cboHakki
        '
        Me.cboHakki.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHakki.Location = New System.Drawing.Point(156, 11)
        Me.cboHakki.Name = "cboHakki"
        Me.cboHakki.Size = New System.Drawing.Size(80, 25)
        '
        'lblSubject
        '
        Me.lblSubject.AutoSize = True
        Me.lblSubject.Location = New System.Drawing.Point(248, 15)
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Text = "과목"
        '
        'cboSubject
        '
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.Location = New System.Drawing.Point(284, 11)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(130, 25)
        '
        'lblPub
        '
        Me.lblPub.AutoSize = True
        Me.lblPub.Location = New System.Drawing.Point(426, 15)
        Me.lblPub.Name = "lblPub"
        Me.lblPub.Text = "출판사"
        '
        'cboPub
        '
        Me.cboPub.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPub.Location = New System.Drawing.Point(476, 11)
        Me.cboPub.Name = "cboPub"
        Me.cboPub.Size = New System.Drawing.Size(150, 25)
        '
        'btnLoad
        '
        Me.btnLoad.Location = New System.Drawing.Point(640, 9)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(90, 30)
        Me.btnLoad.Text = "불러오기"
        Me.btnLoad.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'btnImportOld
        '
        Me.btnImportOld.Location = New System.Drawing.Point(738, 9)
        Me.btnImportOld.Name = "btnImportOld"
        Me.btnImportOld.Size = New System.Drawing.Size(130, 30)
        Me.btnImportOld.Text = "옛 링크 가져오기"
        Me.btnImportOld.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnImportOld.UseVisualStyleBackColor = True
        '
        'btnOpen
        '
        Me.btnOpen.Location = New System.Drawing.Point(876, 9)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(100, 30)
        Me.btnOpen.Text = "링크 열어보기"
        Me.btnOpen.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(1010, 9)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(90, 30)
        Me.btnSave.Text = "저장"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(1106, 9)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 30)
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'dgv
        '
        Me.dgv.AllowUserToAddRows = False
        Me.dgv.AllowUserToDeleteRows = False
        Me.dgv.AllowUserToResizeRows = False
        Me.dgv.BackgroundColor = System.Drawing.Color.White
        Me.dgv.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgv.ColumnHeadersHeight = 30
        Me.dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv.EnableHeadersVisualStyles = False
        Me.dgv.GridColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.dgv.Location = New System.Drawing.Point(0, 48)
        Me.dgv.MultiSelect = False
        Me.dgv.Name = "dgv"
        Me.dgv.RowHeadersVisible = False
        Me.dgv.RowTemplate.Height = 26
        Me.dgv.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgv.Size = New System.Drawing.Size(1200, 684)
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.pnlBottom.Controls.Add(Me.lblStatus)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 732)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(1200, 28)
        '
        'lblStatus
        '
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.lblStatus.Location = New System.Drawing.Point(0, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.lblStatus.Size = New System.Drawing.Size(1200, 28)
        Me.lblStatus.Text = "학년·학기·과목·출판사를 고르고 [불러오기]"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ChasiLinkForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1200, 760)
        Me.Controls.Add(Me.dgv)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlTop)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.MinimumSize = New System.Drawing.Size(1000, 600)
        Me.Name = "ChasiLinkForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "차시 링크 관리 - LANLENIX 교육과정"
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        CType(Me.dgv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlTop As Panel
    Friend WithEvents lblGrade As Label
    Friend WithEvents cboGrade As ComboBox
    Friend WithEvents lblHakki As Label
    Friend WithEvents cboHakki As ComboBox
    Friend WithEvents lblSubject As Label
    Friend WithEvents cboSubject As ComboBox
    Friend WithEvents lblPub As Label
    Friend WithEvents cboPub As ComboBox
    Friend WithEvents btnLoad As Button
    Friend WithEvents btnImportOld As Button
    Friend WithEvents btnOpen As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents dgv As DataGridView
    Friend WithEvents pnlBottom As Panel
    Friend WithEvents lblStatus As Label
End Class
End Namespace
