Namespace Forms
Partial Class GajeongEditForm
    Inherits EduXtraForm

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents headerPanel As Panel
    Friend WithEvents headerLabel As Label
    Friend WithEvents toolbarPanel As Panel
    Friend WithEvents btnAddRow As Button
    Friend WithEvents btnDelRow As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents splitMain As SplitContainer
    Friend WithEvents fpContent As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpContent_Sheet1 As FarPoint.Win.Spread.SheetView

    ' 예문 바구니 (본문 우측)
    Friend WithEvents yemunPanel As Panel
    Friend WithEvents yemunCatPanel As FlowLayoutPanel
    Friend WithEvents lblYemunTitle As Label
    Friend WithEvents fpYemun As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpYemun_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents btnCat최신 As Button
    Friend WithEvents btnCat안전 As Button
    Friend WithEvents btnCat생활인성 As Button
    Friend WithEvents btnCat종합 As Button
    Friend WithEvents btnCat월별 As Button
    Friend WithEvents btnCat올해 As Button
    Friend WithEvents btnCat작년 As Button
    Friend WithEvents btnCat우리학교 As Button
    Friend WithEvents btnYemunSave As Button
    Friend WithEvents btnYemunDel As Button

    Friend WithEvents footerPanel As Panel
    Friend WithEvents footerLabel As Label

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.toolbarPanel = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnDelRow = New System.Windows.Forms.Button()
        Me.btnAddRow = New System.Windows.Forms.Button()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.fpContent = New FarPoint.Win.Spread.FpSpread()
        Me.fpContent_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.yemunPanel = New System.Windows.Forms.Panel()
        Me.fpYemun = New FarPoint.Win.Spread.FpSpread()
        Me.fpYemun_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.yemunCatPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnCat최신 = New System.Windows.Forms.Button()
        Me.btnCat안전 = New System.Windows.Forms.Button()
        Me.btnCat생활인성 = New System.Windows.Forms.Button()
        Me.btnCat종합 = New System.Windows.Forms.Button()
        Me.btnCat월별 = New System.Windows.Forms.Button()
        Me.btnCat올해 = New System.Windows.Forms.Button()
        Me.btnCat작년 = New System.Windows.Forms.Button()
        Me.btnCat우리학교 = New System.Windows.Forms.Button()
        Me.btnYemunSave = New System.Windows.Forms.Button()
        Me.btnYemunDel = New System.Windows.Forms.Button()
        Me.lblYemunTitle = New System.Windows.Forms.Label()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.footerLabel = New System.Windows.Forms.Label()
        Me.headerPanel.SuspendLayout()
        Me.toolbarPanel.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        CType(Me.fpContent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpContent_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.yemunPanel.SuspendLayout()
        CType(Me.fpYemun, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpYemun_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.yemunCatPanel.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1000, 62)
        Me.headerPanel.TabIndex = 0
        '
        'headerLabel
        '
        Me.headerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(0, 0)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Padding = New System.Windows.Forms.Padding(16, 0, 0, 0)
        Me.headerLabel.Size = New System.Drawing.Size(1000, 62)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = "가정통신 편집"
        Me.headerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'toolbarPanel
        '
        Me.toolbarPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.toolbarPanel.Controls.Add(Me.btnClose)
        Me.toolbarPanel.Controls.Add(Me.btnDelRow)
        Me.toolbarPanel.Controls.Add(Me.btnAddRow)
        Me.toolbarPanel.Controls.Add(Me.btnSave)
        Me.toolbarPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.toolbarPanel.Location = New System.Drawing.Point(0, 58)
        Me.toolbarPanel.Name = "toolbarPanel"
        Me.toolbarPanel.Padding = New System.Windows.Forms.Padding(8, 6, 8, 6)
        Me.toolbarPanel.Size = New System.Drawing.Size(1000, 56)
        Me.toolbarPanel.TabIndex = 1
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(14, 9)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(104, 40)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "저장"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSave.UseVisualStyleBackColor = False
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnAddRow
        '
        Me.btnAddRow.BackColor = System.Drawing.Color.White
        Me.btnAddRow.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.btnAddRow.FlatAppearance.BorderSize = 1
        Me.btnAddRow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddRow.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnAddRow.ForeColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(92, Byte), Integer), CType(CType(138, Byte), Integer))
        Me.btnAddRow.Location = New System.Drawing.Point(138, 9)
        Me.btnAddRow.Name = "btnAddRow"
        Me.btnAddRow.Size = New System.Drawing.Size(92, 40)
        Me.btnAddRow.TabIndex = 1
        Me.btnAddRow.Text = "행 추가"
        Me.btnAddRow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAddRow.UseVisualStyleBackColor = False
        Me.btnAddRow.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnDelRow
        '
        Me.btnDelRow.BackColor = System.Drawing.Color.White
        Me.btnDelRow.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(212, Byte), Integer))
        Me.btnDelRow.FlatAppearance.BorderSize = 1
        Me.btnDelRow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelRow.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnDelRow.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(43, Byte), Integer))
        Me.btnDelRow.Location = New System.Drawing.Point(234, 9)
        Me.btnDelRow.Name = "btnDelRow"
        Me.btnDelRow.Size = New System.Drawing.Size(92, 40)
        Me.btnDelRow.TabIndex = 2
        Me.btnDelRow.Text = "행 삭제"
        Me.btnDelRow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDelRow.UseVisualStyleBackColor = False
        Me.btnDelRow.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(908, 9)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(92, 40)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.splitMain.Location = New System.Drawing.Point(0, 104)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.fpContent)
        Me.splitMain.Panel1.Padding = New System.Windows.Forms.Padding(8, 8, 4, 8)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.yemunPanel)
        Me.splitMain.Panel2.Padding = New System.Windows.Forms.Padding(4, 8, 8, 8)
        Me.splitMain.Size = New System.Drawing.Size(1000, 466)
        Me.splitMain.SplitterDistance = 670
        Me.splitMain.SplitterWidth = 6
        Me.splitMain.TabIndex = 2
        '
        'fpContent
        '
        Me.fpContent.BackColor = System.Drawing.Color.White
        Me.fpContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpContent.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpContent.Location = New System.Drawing.Point(8, 8)
        Me.fpContent.Name = "fpContent"
        Me.fpContent.Size = New System.Drawing.Size(548, 450)
        Me.fpContent.TabIndex = 0
        '
        'fpContent_Sheet1
        '
        Me.fpContent_Sheet1.Reset()
        Me.fpContent_Sheet1.SheetName = "본문"
        Me.fpContent_Sheet1.ColumnCount = 2
        Me.fpContent_Sheet1.RowCount = 13
        Me.fpContent_Sheet1.ColumnHeader.Visible = True
        Me.fpContent_Sheet1.RowHeader.Visible = False
        Me.fpContent_Sheet1.GrayAreaBackColor = System.Drawing.Color.White
        Me.fpContent_Sheet1.Columns(0).Label = "순"
        Me.fpContent_Sheet1.Columns(0).Width = 36.0!
        Me.fpContent_Sheet1.Columns(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fpContent_Sheet1.Columns(0).Locked = True
        Me.fpContent_Sheet1.Columns(1).Label = "가정통신 내용"
        Me.fpContent_Sheet1.Columns(1).Width = 500.0!
        Me.fpContent_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.fpContent_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.fpContent_Sheet1.ColumnHeader.DefaultStyle.ForeColor = System.Drawing.Color.White
        Me.fpContent_Sheet1.ColumnHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fpContent_Sheet1.ColumnHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpContent_Sheet1.DefaultStyle.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.fpContent_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpContent.Sheets.Clear()
        Me.fpContent.Sheets.Add(Me.fpContent_Sheet1)
        '
        'yemunPanel
        '
        Me.yemunPanel.Controls.Add(Me.fpYemun)
        Me.yemunPanel.Controls.Add(Me.yemunCatPanel)
        Me.yemunPanel.Controls.Add(Me.lblYemunTitle)
        Me.yemunPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.yemunPanel.Location = New System.Drawing.Point(4, 8)
        Me.yemunPanel.Name = "yemunPanel"
        Me.yemunPanel.Size = New System.Drawing.Size(422, 450)
        Me.yemunPanel.TabIndex = 0
        '
        'fpYemun
        '
        Me.fpYemun.BackColor = System.Drawing.Color.White
        Me.fpYemun.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpYemun.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpYemun.Location = New System.Drawing.Point(0, 114)
        Me.fpYemun.Name = "fpYemun"
        Me.fpYemun.Size = New System.Drawing.Size(422, 336)
        Me.fpYemun.TabIndex = 2
        '
        'fpYemun_Sheet1
        '
        Me.fpYemun_Sheet1.Reset()
        Me.fpYemun_Sheet1.SheetName = "예문"
        Me.fpYemun_Sheet1.ColumnCount = 2
        Me.fpYemun_Sheet1.RowCount = 0
        Me.fpYemun_Sheet1.ColumnHeader.Visible = True
        Me.fpYemun_Sheet1.RowHeader.Visible = False
        Me.fpYemun_Sheet1.GrayAreaBackColor = System.Drawing.Color.White
        Me.fpYemun_Sheet1.Columns(0).Label = "예문 (더블클릭 → 추가)"
        Me.fpYemun_Sheet1.Columns(0).Width = 388.0!
        Me.fpYemun_Sheet1.Columns(0).Locked = True
        Me.fpYemun_Sheet1.Columns(1).Visible = False
        Me.fpYemun_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.fpYemun_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.fpYemun_Sheet1.ColumnHeader.DefaultStyle.ForeColor = System.Drawing.Color.White
        Me.fpYemun_Sheet1.ColumnHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fpYemun_Sheet1.ColumnHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpYemun_Sheet1.DefaultStyle.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.fpYemun_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpYemun.Sheets.Clear()
        Me.fpYemun.Sheets.Add(Me.fpYemun_Sheet1)
        '
        'yemunCatPanel
        '
        Me.yemunCatPanel.Controls.Add(Me.btnCat최신)
        Me.yemunCatPanel.Controls.Add(Me.btnCat안전)
        Me.yemunCatPanel.Controls.Add(Me.btnCat생활인성)
        Me.yemunCatPanel.Controls.Add(Me.btnCat종합)
        Me.yemunCatPanel.Controls.Add(Me.btnCat월별)
        Me.yemunCatPanel.Controls.Add(Me.btnCat올해)
        Me.yemunCatPanel.Controls.Add(Me.btnCat작년)
        Me.yemunCatPanel.Controls.Add(Me.btnCat우리학교)
        Me.yemunCatPanel.Controls.Add(Me.btnYemunSave)
        Me.yemunCatPanel.Controls.Add(Me.btnYemunDel)
        Me.yemunCatPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.yemunCatPanel.Location = New System.Drawing.Point(0, 30)
        Me.yemunCatPanel.Name = "yemunCatPanel"
        Me.yemunCatPanel.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.yemunCatPanel.Size = New System.Drawing.Size(422, 124)
        Me.yemunCatPanel.TabIndex = 1
        '
        'btnCat최신
        '
        Me.btnCat최신.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnCat최신.FlatAppearance.BorderSize = 0
        Me.btnCat최신.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCat최신.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.btnCat최신.ForeColor = System.Drawing.Color.White
        Me.btnCat최신.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCat최신.Name = "btnCat최신"
        Me.btnCat최신.AutoSize = True
        Me.btnCat최신.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCat최신.Padding = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.btnCat최신.Size = New System.Drawing.Size(84, 30)
        Me.btnCat최신.TabIndex = 0
        Me.btnCat최신.Text = "최신예문"
        Me.btnCat최신.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCat최신.UseVisualStyleBackColor = False
        Me.btnCat최신.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnCat안전
        '
        Me.btnCat안전.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnCat안전.FlatAppearance.BorderSize = 0
        Me.btnCat안전.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCat안전.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.btnCat안전.ForeColor = System.Drawing.Color.White
        Me.btnCat안전.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCat안전.Name = "btnCat안전"
        Me.btnCat안전.AutoSize = True
        Me.btnCat안전.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCat안전.Padding = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.btnCat안전.Size = New System.Drawing.Size(84, 30)
        Me.btnCat안전.TabIndex = 1
        Me.btnCat안전.Text = "안전예문"
        Me.btnCat안전.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCat안전.UseVisualStyleBackColor = False
        Me.btnCat안전.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnCat생활인성
        '
        Me.btnCat생활인성.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnCat생활인성.FlatAppearance.BorderSize = 0
        Me.btnCat생활인성.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCat생활인성.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.btnCat생활인성.ForeColor = System.Drawing.Color.White
        Me.btnCat생활인성.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCat생활인성.Name = "btnCat생활인성"
        Me.btnCat생활인성.AutoSize = True
        Me.btnCat생활인성.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCat생활인성.Padding = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.btnCat생활인성.Size = New System.Drawing.Size(86, 30)
        Me.btnCat생활인성.TabIndex = 2
        Me.btnCat생활인성.Text = "생활/인성"
        Me.btnCat생활인성.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCat생활인성.UseVisualStyleBackColor = False
        Me.btnCat생활인성.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnCat종합
        '
        Me.btnCat종합.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnCat종합.FlatAppearance.BorderSize = 0
        Me.btnCat종합.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCat종합.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.btnCat종합.ForeColor = System.Drawing.Color.White
        Me.btnCat종합.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCat종합.Name = "btnCat종합"
        Me.btnCat종합.AutoSize = True
        Me.btnCat종합.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCat종합.Padding = New System.Windows.Forms.Padding(8, 4, 8, 4)
        Me.btnCat종합.Size = New System.Drawing.Size(64, 30)
        Me.btnCat종합.TabIndex = 3
        Me.btnCat종합.Text = "종합"
        Me.btnCat종합.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCat종합.UseVisualStyleBackColor = False
        Me.btnCat종합.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnCat월별
        '
        Me.btnCat월별.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnCat월별.FlatAppearance.BorderSize = 0
        Me.btnCat월별.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCat월별.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.btnCat월별.ForeColor = System.Drawing.Color.White
        Me.btnCat월별.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCat월별.Name = "btnCat월별"
        Me.btnCat월별.AutoSize = True
        Me.btnCat월별.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCat월별.Padding = New System.Windows.Forms.Padding(8, 4, 8, 4)
        Me.btnCat월별.Size = New System.Drawing.Size(64, 30)
        Me.btnCat월별.TabIndex = 4
        Me.btnCat월별.Text = "월별"
        Me.btnCat월별.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCat월별.UseVisualStyleBackColor = False
        Me.btnCat월별.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnCat올해
        '
        Me.btnCat올해.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnCat올해.FlatAppearance.BorderSize = 0
        Me.btnCat올해.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCat올해.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.btnCat올해.ForeColor = System.Drawing.Color.White
        Me.btnCat올해.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCat올해.Name = "btnCat올해"
        Me.btnCat올해.AutoSize = True
        Me.btnCat올해.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCat올해.Padding = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.btnCat올해.Size = New System.Drawing.Size(84, 30)
        Me.btnCat올해.TabIndex = 5
        Me.btnCat올해.Text = "올해예문"
        Me.btnCat올해.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCat올해.UseVisualStyleBackColor = False
        Me.btnCat올해.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnCat작년
        '
        Me.btnCat작년.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnCat작년.FlatAppearance.BorderSize = 0
        Me.btnCat작년.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCat작년.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.btnCat작년.ForeColor = System.Drawing.Color.White
        Me.btnCat작년.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCat작년.Name = "btnCat작년"
        Me.btnCat작년.AutoSize = True
        Me.btnCat작년.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCat작년.Padding = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.btnCat작년.Size = New System.Drawing.Size(84, 30)
        Me.btnCat작년.TabIndex = 6
        Me.btnCat작년.Text = "작년예문"
        Me.btnCat작년.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCat작년.UseVisualStyleBackColor = False
        Me.btnCat작년.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnCat우리학교
        '
        Me.btnCat우리학교.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnCat우리학교.FlatAppearance.BorderSize = 0
        Me.btnCat우리학교.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCat우리학교.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.btnCat우리학교.ForeColor = System.Drawing.Color.White
        Me.btnCat우리학교.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCat우리학교.Name = "btnCat우리학교"
        Me.btnCat우리학교.AutoSize = True
        Me.btnCat우리학교.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCat우리학교.Padding = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.btnCat우리학교.Size = New System.Drawing.Size(84, 30)
        Me.btnCat우리학교.TabIndex = 7
        Me.btnCat우리학교.Text = "우리학교"
        Me.btnCat우리학교.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCat우리학교.UseVisualStyleBackColor = False
        Me.btnCat우리학교.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnYemunSave
        '
        Me.btnYemunSave.BackColor = System.Drawing.Color.White
        Me.btnYemunSave.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.btnYemunSave.FlatAppearance.BorderSize = 1
        Me.btnYemunSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnYemunSave.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.btnYemunSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(92, Byte), Integer), CType(CType(138, Byte), Integer))
        Me.btnYemunSave.Margin = New System.Windows.Forms.Padding(2)
        Me.btnYemunSave.Name = "btnYemunSave"
        Me.btnYemunSave.AutoSize = True
        Me.btnYemunSave.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnYemunSave.Padding = New System.Windows.Forms.Padding(8, 4, 8, 4)
        Me.btnYemunSave.Size = New System.Drawing.Size(90, 30)
        Me.btnYemunSave.TabIndex = 5
        Me.btnYemunSave.Text = "예문 등록"
        Me.btnYemunSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnYemunSave.UseVisualStyleBackColor = False
        Me.btnYemunSave.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnYemunDel
        '
        Me.btnYemunDel.BackColor = System.Drawing.Color.White
        Me.btnYemunDel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(212, Byte), Integer))
        Me.btnYemunDel.FlatAppearance.BorderSize = 1
        Me.btnYemunDel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnYemunDel.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.btnYemunDel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(43, Byte), Integer))
        Me.btnYemunDel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnYemunDel.Name = "btnYemunDel"
        Me.btnYemunDel.AutoSize = True
        Me.btnYemunDel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnYemunDel.Padding = New System.Windows.Forms.Padding(8, 4, 8, 4)
        Me.btnYemunDel.Size = New System.Drawing.Size(90, 30)
        Me.btnYemunDel.TabIndex = 6
        Me.btnYemunDel.Text = "예문 삭제"
        Me.btnYemunDel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnYemunDel.UseVisualStyleBackColor = False
        Me.btnYemunDel.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'lblYemunTitle
        '
        Me.lblYemunTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.lblYemunTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblYemunTitle.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblYemunTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblYemunTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblYemunTitle.Name = "lblYemunTitle"
        Me.lblYemunTitle.Padding = New System.Windows.Forms.Padding(8, 0, 0, 0)
        Me.lblYemunTitle.Size = New System.Drawing.Size(422, 30)
        Me.lblYemunTitle.TabIndex = 0
        Me.lblYemunTitle.Text = "예문 라이브러리 (더블클릭하면 왼쪽에 추가)"
        Me.lblYemunTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.footerLabel)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 570)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1000, 34)
        Me.footerPanel.TabIndex = 3
        '
        'footerLabel
        '
        Me.footerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.footerLabel.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.footerLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.footerLabel.Location = New System.Drawing.Point(0, 0)
        Me.footerLabel.Name = "footerLabel"
        Me.footerLabel.Padding = New System.Windows.Forms.Padding(8, 0, 0, 0)
        Me.footerLabel.Size = New System.Drawing.Size(1000, 28)
        Me.footerLabel.TabIndex = 0
        Me.footerLabel.Text = "  오른쪽 예문을 두 번 누르면 들어옵니다"
        Me.footerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GajeongEditForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1500, 960)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.toolbarPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimizeBox = False
        Me.Name = "GajeongEditForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "가정통신 편집"
        Me.headerPanel.ResumeLayout(False)
        Me.toolbarPanel.ResumeLayout(False)
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        CType(Me.fpContent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpContent_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.yemunPanel.ResumeLayout(False)
        CType(Me.fpYemun, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpYemun_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.yemunCatPanel.ResumeLayout(False)
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
