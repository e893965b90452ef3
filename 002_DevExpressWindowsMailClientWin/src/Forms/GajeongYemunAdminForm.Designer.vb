Imports System.Windows.Forms
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GajeongYemunAdminForm
    Inherits EduXtraForm

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents headerPanel As Panel
    Friend WithEvents headerLabel As Label
    Friend WithEvents catPanel As FlowLayoutPanel
    Friend WithEvents btnCat최신 As Button
    Friend WithEvents btnCat안전 As Button
    Friend WithEvents btnCat생활인성 As Button
    Friend WithEvents btnCat종합 As Button
    Friend WithEvents btnCat월별 As Button
    Friend WithEvents btnCat올해 As Button
    Friend WithEvents btnCat작년 As Button
    Friend WithEvents btnCat우리학교 As Button
    Friend WithEvents lblTop As Label
    Friend WithEvents fpSel As FpSpread
    Friend WithEvents fpSel_Sheet1 As SheetView
    Friend WithEvents lblBot As Label
    Friend WithEvents fpPool As FpSpread
    Friend WithEvents fpPool_Sheet1 As SheetView
    Friend WithEvents footerPanel As Panel
    Friend WithEvents footerLabel As Label

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.catPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnCat최신 = New System.Windows.Forms.Button()
        Me.btnCat안전 = New System.Windows.Forms.Button()
        Me.btnCat생활인성 = New System.Windows.Forms.Button()
        Me.btnCat종합 = New System.Windows.Forms.Button()
        Me.btnCat월별 = New System.Windows.Forms.Button()
        Me.btnCat올해 = New System.Windows.Forms.Button()
        Me.btnCat작년 = New System.Windows.Forms.Button()
        Me.btnCat우리학교 = New System.Windows.Forms.Button()
        Me.lblTop = New System.Windows.Forms.Label()
        Me.fpSel = New FarPoint.Win.Spread.FpSpread()
        Me.fpSel_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.lblBot = New System.Windows.Forms.Label()
        Me.fpPool = New FarPoint.Win.Spread.FpSpread()
        Me.fpPool_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.footerLabel = New System.Windows.Forms.Label()
        Me.headerPanel.SuspendLayout()
        Me.catPanel.SuspendLayout()
        CType(Me.fpSel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpSel_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpPool, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpPool_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1500, 62)
        Me.headerPanel.TabIndex = 0
        Me.headerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(0, 0)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Padding = New System.Windows.Forms.Padding(16, 0, 0, 0)
        Me.headerLabel.Size = New System.Drawing.Size(1500, 62)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = "가정통신 예문관리"
        Me.headerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.catPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.catPanel.Controls.Add(Me.btnCat최신)
        Me.catPanel.Controls.Add(Me.btnCat안전)
        Me.catPanel.Controls.Add(Me.btnCat생활인성)
        Me.catPanel.Controls.Add(Me.btnCat종합)
        Me.catPanel.Controls.Add(Me.btnCat월별)
        Me.catPanel.Controls.Add(Me.btnCat올해)
        Me.catPanel.Controls.Add(Me.btnCat작년)
        Me.catPanel.Controls.Add(Me.btnCat우리학교)
        Me.catPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.catPanel.Location = New System.Drawing.Point(0, 64)
        Me.catPanel.Name = "catPanel"
        Me.catPanel.Padding = New System.Windows.Forms.Padding(10, 8, 10, 8)
        Me.catPanel.Size = New System.Drawing.Size(1500, 52)
        Me.catPanel.TabIndex = 1
        Me.catPanel.WrapContents = False
        Me.btnCat최신.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnCat최신.FlatAppearance.BorderSize = 0
        Me.btnCat최신.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCat최신.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnCat최신.ForeColor = System.Drawing.Color.White
        Me.btnCat최신.Margin = New System.Windows.Forms.Padding(3)
        Me.btnCat최신.Name = "btnCat최신"
        Me.btnCat최신.AutoSize = True
        Me.btnCat최신.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCat최신.Padding = New System.Windows.Forms.Padding(10, 4, 10, 4)
        Me.btnCat최신.Size = New System.Drawing.Size(90, 34)
        Me.btnCat최신.TabIndex = 0
        Me.btnCat최신.Text = "최신예문"
        Me.btnCat최신.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCat최신.UseVisualStyleBackColor = False
        Me.btnCat최신.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCat안전.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnCat안전.FlatAppearance.BorderSize = 0
        Me.btnCat안전.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCat안전.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnCat안전.ForeColor = System.Drawing.Color.FromArgb(CType(CType(88, Byte), Integer), CType(CType(98, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.btnCat안전.Margin = New System.Windows.Forms.Padding(3)
        Me.btnCat안전.Name = "btnCat안전"
        Me.btnCat안전.AutoSize = True
        Me.btnCat안전.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCat안전.Padding = New System.Windows.Forms.Padding(10, 4, 10, 4)
        Me.btnCat안전.Size = New System.Drawing.Size(90, 34)
        Me.btnCat안전.TabIndex = 1
        Me.btnCat안전.Text = "안전예문"
        Me.btnCat안전.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCat안전.UseVisualStyleBackColor = False
        Me.btnCat안전.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCat생활인성.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnCat생활인성.FlatAppearance.BorderSize = 0
        Me.btnCat생활인성.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCat생활인성.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnCat생활인성.ForeColor = System.Drawing.Color.FromArgb(CType(CType(88, Byte), Integer), CType(CType(98, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.btnCat생활인성.Margin = New System.Windows.Forms.Padding(3)
        Me.btnCat생활인성.Name = "btnCat생활인성"
        Me.btnCat생활인성.AutoSize = True
        Me.btnCat생활인성.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCat생활인성.Padding = New System.Windows.Forms.Padding(10, 4, 10, 4)
        Me.btnCat생활인성.Size = New System.Drawing.Size(92, 34)
        Me.btnCat생활인성.TabIndex = 2
        Me.btnCat생활인성.Text = "생활/인성"
        Me.btnCat생활인성.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCat생활인성.UseVisualStyleBackColor = False
        Me.btnCat생활인성.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCat종합.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnCat종합.FlatAppearance.BorderSize = 0
        Me.btnCat종합.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCat종합.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnCat종합.ForeColor = System.Drawing.Color.FromArgb(CType(CType(88, Byte), Integer), CType(CType(98, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.btnCat종합.Margin = New System.Windows.Forms.Padding(3)
        Me.btnCat종합.Name = "btnCat종합"
        Me.btnCat종합.AutoSize = True
        Me.btnCat종합.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCat종합.Padding = New System.Windows.Forms.Padding(14, 4, 14, 4)
        Me.btnCat종합.Size = New System.Drawing.Size(68, 34)
        Me.btnCat종합.TabIndex = 3
        Me.btnCat종합.Text = "종합"
        Me.btnCat종합.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCat종합.UseVisualStyleBackColor = False
        Me.btnCat종합.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCat월별.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnCat월별.FlatAppearance.BorderSize = 0
        Me.btnCat월별.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCat월별.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnCat월별.ForeColor = System.Drawing.Color.FromArgb(CType(CType(88, Byte), Integer), CType(CType(98, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.btnCat월별.Margin = New System.Windows.Forms.Padding(3)
        Me.btnCat월별.Name = "btnCat월별"
        Me.btnCat월별.AutoSize = True
        Me.btnCat월별.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCat월별.Padding = New System.Windows.Forms.Padding(14, 4, 14, 4)
        Me.btnCat월별.Size = New System.Drawing.Size(68, 34)
        Me.btnCat월별.TabIndex = 4
        Me.btnCat월별.Text = "월별"
        Me.btnCat월별.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCat월별.UseVisualStyleBackColor = False
        Me.btnCat월별.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCat올해.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnCat올해.FlatAppearance.BorderSize = 0
        Me.btnCat올해.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCat올해.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnCat올해.ForeColor = System.Drawing.Color.FromArgb(CType(CType(88, Byte), Integer), CType(CType(98, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.btnCat올해.Margin = New System.Windows.Forms.Padding(3)
        Me.btnCat올해.Name = "btnCat올해"
        Me.btnCat올해.AutoSize = True
        Me.btnCat올해.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCat올해.Padding = New System.Windows.Forms.Padding(10, 4, 10, 4)
        Me.btnCat올해.Size = New System.Drawing.Size(90, 34)
        Me.btnCat올해.TabIndex = 5
        Me.btnCat올해.Text = "올해예문"
        Me.btnCat올해.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCat올해.UseVisualStyleBackColor = False
        Me.btnCat올해.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCat작년.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnCat작년.FlatAppearance.BorderSize = 0
        Me.btnCat작년.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCat작년.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnCat작년.ForeColor = System.Drawing.Color.FromArgb(CType(CType(88, Byte), Integer), CType(CType(98, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.btnCat작년.Margin = New System.Windows.Forms.Padding(3)
        Me.btnCat작년.Name = "btnCat작년"
        Me.btnCat작년.AutoSize = True
        Me.btnCat작년.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCat작년.Padding = New System.Windows.Forms.Padding(10, 4, 10, 4)
        Me.btnCat작년.Size = New System.Drawing.Size(90, 34)
        Me.btnCat작년.TabIndex = 6
        Me.btnCat작년.Text = "작년예문"
        Me.btnCat작년.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCat작년.UseVisualStyleBackColor = False
        Me.btnCat작년.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCat우리학교.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnCat우리학교.FlatAppearance.BorderSize = 0
        Me.btnCat우리학교.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCat우리학교.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnCat우리학교.ForeColor = System.Drawing.Color.FromArgb(CType(CType(88, Byte), Integer), CType(CType(98, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.btnCat우리학교.Margin = New System.Windows.Forms.Padding(3)
        Me.btnCat우리학교.Name = "btnCat우리학교"
        Me.btnCat우리학교.AutoSize = True
        Me.btnCat우리학교.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCat우리학교.Padding = New System.Windows.Forms.Padding(10, 4, 10, 4)
        Me.btnCat우리학교.Size = New System.Drawing.Size(90, 34)
        Me.btnCat우리학교.TabIndex = 7
        Me.btnCat우리학교.Text = "우리학교"
        Me.btnCat우리학교.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCat우리학교.UseVisualStyleBackColor = False
        Me.btnCat우리학교.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTop.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblTop.ForeColor = System.Drawing.Color.White
        Me.lblTop.Location = New System.Drawing.Point(0, 116)
        Me.lblTop.Name = "lblTop"
        Me.lblTop.Padding = New System.Windows.Forms.Padding(12, 0, 0, 0)
        Me.lblTop.Size = New System.Drawing.Size(1500, 32)
        Me.lblTop.TabIndex = 2
        Me.lblTop.Text = "① 선생님이 보는 선별 예문"
        Me.lblTop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.fpSel.BackColor = System.Drawing.Color.White
        Me.fpSel.Dock = System.Windows.Forms.DockStyle.Top
        Me.fpSel.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpSel.Location = New System.Drawing.Point(0, 148)
        Me.fpSel.Name = "fpSel"
        Me.fpSel.Size = New System.Drawing.Size(1500, 330)
        Me.fpSel.TabIndex = 3
        Me.fpSel_Sheet1.Reset()
        Me.fpSel_Sheet1.SheetName = "선별"
        Me.fpSel_Sheet1.ColumnCount = 3
        Me.fpSel_Sheet1.RowCount = 0
        Me.fpSel_Sheet1.ColumnHeader.Visible = True
        Me.fpSel_Sheet1.RowHeader.Visible = False
        Me.fpSel_Sheet1.GrayAreaBackColor = System.Drawing.Color.White
        Me.fpSel_Sheet1.Protect = True
        Me.fpSel_Sheet1.Columns(0).Label = "순"
        Me.fpSel_Sheet1.Columns(0).Width = 46.0!
        Me.fpSel_Sheet1.Columns(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fpSel_Sheet1.Columns(0).Locked = True
        Me.fpSel_Sheet1.Columns(1).Label = "예문 본문"
        Me.fpSel_Sheet1.Columns(1).Width = 1400.0!
        Me.fpSel_Sheet1.Columns(1).Locked = True
        Me.fpSel_Sheet1.Columns(2).Visible = False
        Me.fpSel_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.fpSel_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.fpSel_Sheet1.ColumnHeader.DefaultStyle.ForeColor = System.Drawing.Color.White
        Me.fpSel_Sheet1.ColumnHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fpSel_Sheet1.ColumnHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpSel_Sheet1.DefaultStyle.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.fpSel_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpSel.Sheets.Clear()
        Me.fpSel.Sheets.Add(Me.fpSel_Sheet1)
        Me.lblBot.BackColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.lblBot.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblBot.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblBot.ForeColor = System.Drawing.Color.White
        Me.lblBot.Location = New System.Drawing.Point(0, 478)
        Me.lblBot.Name = "lblBot"
        Me.lblBot.Padding = New System.Windows.Forms.Padding(12, 0, 0, 0)
        Me.lblBot.Size = New System.Drawing.Size(1500, 32)
        Me.lblBot.TabIndex = 4
        Me.lblBot.Text = "② 전체 쌓인 예문 (전국 누적)"
        Me.lblBot.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.fpPool.BackColor = System.Drawing.Color.White
        Me.fpPool.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpPool.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpPool.Location = New System.Drawing.Point(0, 510)
        Me.fpPool.Name = "fpPool"
        Me.fpPool.Size = New System.Drawing.Size(1500, 416)
        Me.fpPool.TabIndex = 5
        Me.fpPool_Sheet1.Reset()
        Me.fpPool_Sheet1.SheetName = "전체풀"
        Me.fpPool_Sheet1.ColumnCount = 3
        Me.fpPool_Sheet1.RowCount = 0
        Me.fpPool_Sheet1.ColumnHeader.Visible = True
        Me.fpPool_Sheet1.RowHeader.Visible = False
        Me.fpPool_Sheet1.GrayAreaBackColor = System.Drawing.Color.White
        Me.fpPool_Sheet1.Protect = True
        Me.fpPool_Sheet1.Columns(0).Label = "순"
        Me.fpPool_Sheet1.Columns(0).Width = 56.0!
        Me.fpPool_Sheet1.Columns(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fpPool_Sheet1.Columns(0).Locked = True
        Me.fpPool_Sheet1.Columns(1).Label = "예문 본문"
        Me.fpPool_Sheet1.Columns(1).Width = 1390.0!
        Me.fpPool_Sheet1.Columns(1).Locked = True
        Me.fpPool_Sheet1.Columns(2).Visible = False
        Me.fpPool_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.fpPool_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.fpPool_Sheet1.ColumnHeader.DefaultStyle.ForeColor = System.Drawing.Color.White
        Me.fpPool_Sheet1.ColumnHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fpPool_Sheet1.ColumnHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpPool_Sheet1.DefaultStyle.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.fpPool_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpPool.Sheets.Clear()
        Me.fpPool.Sheets.Add(Me.fpPool_Sheet1)
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.footerLabel)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 926)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1500, 34)
        Me.footerPanel.TabIndex = 6
        Me.footerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.footerLabel.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.footerLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.footerLabel.Location = New System.Drawing.Point(0, 0)
        Me.footerLabel.Name = "footerLabel"
        Me.footerLabel.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.footerLabel.Size = New System.Drawing.Size(1500, 34)
        Me.footerLabel.TabIndex = 0
        Me.footerLabel.Text = "  카테고리 버튼을 눌러 위 그리드(선별 예문)를 갱신하세요. (읽기 전용)"
        Me.footerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1500, 960)
        Me.Controls.Add(Me.fpPool)
        Me.Controls.Add(Me.lblBot)
        Me.Controls.Add(Me.fpSel)
        Me.Controls.Add(Me.lblTop)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.catPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "GajeongYemunAdminForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "가정통신 예문관리"
        Me.headerPanel.ResumeLayout(False)
        Me.catPanel.ResumeLayout(False)
        Me.catPanel.PerformLayout()
        CType(Me.fpSel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpSel_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpPool, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpPool_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace
