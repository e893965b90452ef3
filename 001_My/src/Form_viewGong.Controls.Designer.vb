Partial Class Form_viewGong
    Inherits System.Windows.Forms.Form

    'NOTE: 아래 프로시저는 Windows Form 디자이너에 필요합니다.
    'Windows Form 디자이너를 사용하여 수정할 수 있습니다.  
    'Visual Basic 코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim EnhancedColumnHeaderRenderer1 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer1 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer2 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer2 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer3 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer3 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer4 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer4 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer5 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer5 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer6 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer6 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer7 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer7 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer8 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer8 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer9 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer9 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer10 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer10 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer11 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer11 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer12 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer12 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Me.Panel_OutLine = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.allSchool = New System.Windows.Forms.LinkLabel()
        Me.mySchool = New System.Windows.Forms.LinkLabel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Fp1 = New FarPoint.Win.Spread.FpSpread()
        Me.Fp1_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Rich2 = New System.Windows.Forms.RichTextBox()
        Me.Rich1 = New System.Windows.Forms.RichTextBox()
        Me.Button_03 = New System.Windows.Forms.Button()
        Me.Button_02 = New System.Windows.Forms.Button()
        Me.Button_01 = New System.Windows.Forms.Button()
        Me.Picture_01 = New System.Windows.Forms.PictureBox()
        Me.Label_Title = New System.Windows.Forms.Label()
        Me.PictureBox_Title = New System.Windows.Forms.PictureBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Open_01 = New System.Windows.Forms.OpenFileDialog()
        Me.Panel_OutLine.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.Fp1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Fp1_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture_01, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Title, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'EnhancedColumnHeaderRenderer1
        '
        EnhancedColumnHeaderRenderer1.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer1, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedColumnHeaderRenderer1"
        EnhancedColumnHeaderRenderer1.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer1, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        EnhancedColumnHeaderRenderer1.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer1.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer1.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer1, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedColumnHeaderRenderer1, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer1
        '
        EnhancedRowHeaderRenderer1.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedRowHeaderRenderer1, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedRowHeaderRenderer1"
        EnhancedRowHeaderRenderer1.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer1, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        EnhancedRowHeaderRenderer1.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer1.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer1.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer1, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedRowHeaderRenderer1, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer2
        '
        EnhancedColumnHeaderRenderer2.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer2, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).BackColor = System.Drawing.SystemColors.Control
        CType(EnhancedColumnHeaderRenderer2, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        CType(EnhancedColumnHeaderRenderer2, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ForeColor = System.Drawing.SystemColors.ControlText
        CType(EnhancedColumnHeaderRenderer2, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedColumnHeaderRenderer2"
        EnhancedColumnHeaderRenderer2.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer2, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        CType(EnhancedColumnHeaderRenderer2, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer2.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer2.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer2.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer2, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedColumnHeaderRenderer2, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer2
        '
        EnhancedRowHeaderRenderer2.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedRowHeaderRenderer2, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).BackColor = System.Drawing.SystemColors.Control
        CType(EnhancedRowHeaderRenderer2, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        CType(EnhancedRowHeaderRenderer2, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ForeColor = System.Drawing.SystemColors.ControlText
        CType(EnhancedRowHeaderRenderer2, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedRowHeaderRenderer2"
        EnhancedRowHeaderRenderer2.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer2, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        CType(EnhancedRowHeaderRenderer2, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer2.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer2.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer2.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer2, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedRowHeaderRenderer2, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer3
        '
        EnhancedColumnHeaderRenderer3.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer3, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedColumnHeaderRenderer3"
        EnhancedColumnHeaderRenderer3.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer3, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        EnhancedColumnHeaderRenderer3.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer3.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer3.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer3, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedColumnHeaderRenderer3, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer3
        '
        EnhancedRowHeaderRenderer3.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedRowHeaderRenderer3, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedRowHeaderRenderer3"
        EnhancedRowHeaderRenderer3.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer3, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        EnhancedRowHeaderRenderer3.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer3.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer3.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer3, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedRowHeaderRenderer3, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer4
        '
        EnhancedColumnHeaderRenderer4.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer4, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).BackColor = System.Drawing.SystemColors.Control
        CType(EnhancedColumnHeaderRenderer4, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        CType(EnhancedColumnHeaderRenderer4, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ForeColor = System.Drawing.SystemColors.ControlText
        CType(EnhancedColumnHeaderRenderer4, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedColumnHeaderRenderer4"
        EnhancedColumnHeaderRenderer4.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer4, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        CType(EnhancedColumnHeaderRenderer4, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer4.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer4.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer4.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer4, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedColumnHeaderRenderer4, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer4
        '
        EnhancedRowHeaderRenderer4.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedRowHeaderRenderer4, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).BackColor = System.Drawing.SystemColors.Control
        CType(EnhancedRowHeaderRenderer4, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        CType(EnhancedRowHeaderRenderer4, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ForeColor = System.Drawing.SystemColors.ControlText
        CType(EnhancedRowHeaderRenderer4, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedRowHeaderRenderer4"
        EnhancedRowHeaderRenderer4.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer4, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        CType(EnhancedRowHeaderRenderer4, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer4.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer4.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer4.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer4, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedRowHeaderRenderer4, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer5
        '
        EnhancedColumnHeaderRenderer5.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer5, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedColumnHeaderRenderer5"
        EnhancedColumnHeaderRenderer5.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer5, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        EnhancedColumnHeaderRenderer5.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer5.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer5.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer5, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedColumnHeaderRenderer5, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer5
        '
        EnhancedRowHeaderRenderer5.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedRowHeaderRenderer5, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedRowHeaderRenderer5"
        EnhancedRowHeaderRenderer5.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer5, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        EnhancedRowHeaderRenderer5.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer5.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer5.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer5, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedRowHeaderRenderer5, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer6
        '
        EnhancedColumnHeaderRenderer6.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer6, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).BackColor = System.Drawing.SystemColors.Control
        CType(EnhancedColumnHeaderRenderer6, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        CType(EnhancedColumnHeaderRenderer6, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ForeColor = System.Drawing.SystemColors.ControlText
        CType(EnhancedColumnHeaderRenderer6, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedColumnHeaderRenderer6"
        EnhancedColumnHeaderRenderer6.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer6, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        CType(EnhancedColumnHeaderRenderer6, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer6.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer6.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer6.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer6, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedColumnHeaderRenderer6, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer6
        '
        EnhancedRowHeaderRenderer6.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedRowHeaderRenderer6, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).BackColor = System.Drawing.SystemColors.Control
        CType(EnhancedRowHeaderRenderer6, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        CType(EnhancedRowHeaderRenderer6, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ForeColor = System.Drawing.SystemColors.ControlText
        CType(EnhancedRowHeaderRenderer6, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedRowHeaderRenderer6"
        EnhancedRowHeaderRenderer6.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer6, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        CType(EnhancedRowHeaderRenderer6, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer6.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer6.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer6.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer6, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedRowHeaderRenderer6, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer7
        '
        EnhancedColumnHeaderRenderer7.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer7, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedColumnHeaderRenderer7"
        EnhancedColumnHeaderRenderer7.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer7, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        EnhancedColumnHeaderRenderer7.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer7.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer7.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer7, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedColumnHeaderRenderer7, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer7
        '
        EnhancedRowHeaderRenderer7.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedRowHeaderRenderer7, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedRowHeaderRenderer7"
        EnhancedRowHeaderRenderer7.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer7, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        EnhancedRowHeaderRenderer7.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer7.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer7.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer7, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedRowHeaderRenderer7, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer8
        '
        EnhancedColumnHeaderRenderer8.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer8, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).BackColor = System.Drawing.SystemColors.Control
        CType(EnhancedColumnHeaderRenderer8, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        CType(EnhancedColumnHeaderRenderer8, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ForeColor = System.Drawing.SystemColors.ControlText
        CType(EnhancedColumnHeaderRenderer8, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedColumnHeaderRenderer8"
        EnhancedColumnHeaderRenderer8.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer8, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        CType(EnhancedColumnHeaderRenderer8, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer8.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer8.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer8.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer8, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedColumnHeaderRenderer8, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer8
        '
        EnhancedRowHeaderRenderer8.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedRowHeaderRenderer8, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).BackColor = System.Drawing.SystemColors.Control
        CType(EnhancedRowHeaderRenderer8, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        CType(EnhancedRowHeaderRenderer8, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ForeColor = System.Drawing.SystemColors.ControlText
        CType(EnhancedRowHeaderRenderer8, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedRowHeaderRenderer8"
        EnhancedRowHeaderRenderer8.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer8, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        CType(EnhancedRowHeaderRenderer8, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer8.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer8.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer8.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer8, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedRowHeaderRenderer8, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer9
        '
        EnhancedColumnHeaderRenderer9.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer9, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedColumnHeaderRenderer9"
        EnhancedColumnHeaderRenderer9.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer9, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        EnhancedColumnHeaderRenderer9.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer9.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer9.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer9, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedColumnHeaderRenderer9, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer9
        '
        EnhancedRowHeaderRenderer9.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedRowHeaderRenderer9, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedRowHeaderRenderer9"
        EnhancedRowHeaderRenderer9.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer9, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        EnhancedRowHeaderRenderer9.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer9.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer9.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer9, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedRowHeaderRenderer9, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer10
        '
        EnhancedColumnHeaderRenderer10.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer10, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).BackColor = System.Drawing.SystemColors.Control
        CType(EnhancedColumnHeaderRenderer10, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        CType(EnhancedColumnHeaderRenderer10, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ForeColor = System.Drawing.SystemColors.ControlText
        CType(EnhancedColumnHeaderRenderer10, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedColumnHeaderRenderer10"
        EnhancedColumnHeaderRenderer10.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer10, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        CType(EnhancedColumnHeaderRenderer10, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer10.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer10.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer10.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer10, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedColumnHeaderRenderer10, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer10
        '
        EnhancedRowHeaderRenderer10.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedRowHeaderRenderer10, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).BackColor = System.Drawing.SystemColors.Control
        CType(EnhancedRowHeaderRenderer10, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        CType(EnhancedRowHeaderRenderer10, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ForeColor = System.Drawing.SystemColors.ControlText
        CType(EnhancedRowHeaderRenderer10, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedRowHeaderRenderer10"
        EnhancedRowHeaderRenderer10.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer10, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        CType(EnhancedRowHeaderRenderer10, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer10.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer10.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer10.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer10, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedRowHeaderRenderer10, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer11
        '
        EnhancedColumnHeaderRenderer11.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer11, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedColumnHeaderRenderer11"
        EnhancedColumnHeaderRenderer11.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer11, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        EnhancedColumnHeaderRenderer11.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer11.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer11.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer11, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedColumnHeaderRenderer11, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer11
        '
        EnhancedRowHeaderRenderer11.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedRowHeaderRenderer11, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedRowHeaderRenderer11"
        EnhancedRowHeaderRenderer11.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer11, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        EnhancedRowHeaderRenderer11.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer11.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer11.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer11, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedRowHeaderRenderer11, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer12
        '
        EnhancedColumnHeaderRenderer12.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer12, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).BackColor = System.Drawing.SystemColors.Control
        CType(EnhancedColumnHeaderRenderer12, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        CType(EnhancedColumnHeaderRenderer12, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ForeColor = System.Drawing.SystemColors.ControlText
        CType(EnhancedColumnHeaderRenderer12, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedColumnHeaderRenderer12"
        EnhancedColumnHeaderRenderer12.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer12, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        CType(EnhancedColumnHeaderRenderer12, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer12.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer12.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer12.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedColumnHeaderRenderer12, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedColumnHeaderRenderer12, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer12
        '
        EnhancedRowHeaderRenderer12.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CType(EnhancedRowHeaderRenderer12, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).BackColor = System.Drawing.SystemColors.Control
        CType(EnhancedRowHeaderRenderer12, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        CType(EnhancedRowHeaderRenderer12, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ForeColor = System.Drawing.SystemColors.ControlText
        CType(EnhancedRowHeaderRenderer12, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).Name = "EnhancedRowHeaderRenderer12"
        EnhancedRowHeaderRenderer12.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer12, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).PictureZoomEffect = False
        CType(EnhancedRowHeaderRenderer12, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer12.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer12.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer12.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        CType(EnhancedRowHeaderRenderer12, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).TextRotationAngle = 0.0R
        CType(EnhancedRowHeaderRenderer12, FarPoint.Win.Spread.CellType.ColumnHeaderRenderer).ZoomFactor = 1.0!
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
        InitializeComponentPart6()
        InitializeComponentPart7()
        InitializeComponentPart8()
        InitializeComponentPart9()
        InitializeComponentPart10()
        InitializeComponentPart11()
    End Sub
End Class
