Partial Class Form_1Tc
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim FlatColumnFooterRenderer1 As FarPoint.Win.Spread.CellType.FlatColumnFooterRenderer = New FarPoint.Win.Spread.CellType.FlatColumnFooterRenderer()
        Dim EnhancedColumnHeaderRenderer1 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer1 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim FlatColumnFooterRenderer4 As FarPoint.Win.Spread.CellType.FlatColumnFooterRenderer = New FarPoint.Win.Spread.CellType.FlatColumnFooterRenderer()
        Dim EnhancedColumnHeaderRenderer6 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer6 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer7 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer7 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim FlatColumnFooterRenderer2 As FarPoint.Win.Spread.CellType.FlatColumnFooterRenderer = New FarPoint.Win.Spread.CellType.FlatColumnFooterRenderer()
        Dim EnhancedColumnHeaderRenderer2 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer2 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer3 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer3 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim FlatColumnFooterRenderer3 As FarPoint.Win.Spread.CellType.FlatColumnFooterRenderer = New FarPoint.Win.Spread.CellType.FlatColumnFooterRenderer()
        Dim EnhancedColumnHeaderRenderer4 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer4 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer5 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer5 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim FlatColumnFooterRenderer5 As FarPoint.Win.Spread.CellType.FlatColumnFooterRenderer = New FarPoint.Win.Spread.CellType.FlatColumnFooterRenderer()
        Dim EnhancedColumnHeaderRenderer8 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer8 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer9 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer9 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim FlatColumnFooterRenderer6 As FarPoint.Win.Spread.CellType.FlatColumnFooterRenderer = New FarPoint.Win.Spread.CellType.FlatColumnFooterRenderer()
        Dim EnhancedColumnHeaderRenderer10 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer10 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer11 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer11 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim FlatColumnFooterRenderer7 As FarPoint.Win.Spread.CellType.FlatColumnFooterRenderer = New FarPoint.Win.Spread.CellType.FlatColumnFooterRenderer()
        Dim EnhancedColumnHeaderRenderer12 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer12 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer13 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer13 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim FlatColumnFooterRenderer8 As FarPoint.Win.Spread.CellType.FlatColumnFooterRenderer = New FarPoint.Win.Spread.CellType.FlatColumnFooterRenderer()
        Dim EnhancedColumnHeaderRenderer14 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer14 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.hs = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SEL10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.SEL20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.스케줄 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.학부모상담 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.학부모녹색 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Panel_Ttile = New System.Windows.Forms.Panel()
        Me.Up_information = New System.Windows.Forms.Panel()
        Me.Logo = New System.Windows.Forms.PictureBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.SettingButton = New System.Windows.Forms.Button()
        Me.MenuButton = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Weekday = New System.Windows.Forms.Panel()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.BigScreen = New System.Windows.Forms.Button()
        Me.MiddleScreen = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SmallScreen = New System.Windows.Forms.Button()
        Me.내아이디라벨 = New System.Windows.Forms.Label()
        Me.DateMove = New System.Windows.Forms.Panel()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.RightDayButton = New System.Windows.Forms.Button()
        Me.RightWeekButton = New System.Windows.Forms.Button()
        Me.LeftWeekButton = New System.Windows.Forms.Button()
        Me.LeftDayButton = New System.Windows.Forms.Button()
        Me.DateBackground = New System.Windows.Forms.PictureBox()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.PictureBox_Title = New System.Windows.Forms.PictureBox()
        Me.PictureBox_Max = New System.Windows.Forms.PictureBox()
        Me.PictureBox_Close = New System.Windows.Forms.PictureBox()
        Me.PictureBox_Min = New System.Windows.Forms.PictureBox()
        Me.PictureBox_Icon = New System.Windows.Forms.PictureBox()
        Me.LinkLabel13 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel7 = New System.Windows.Forms.LinkLabel()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Rpanlel = New System.Windows.Forms.Panel()
        Me.LinkLabel16 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel11 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel5 = New System.Windows.Forms.LinkLabel()
        Me.Combo_01 = New System.Windows.Forms.ComboBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.LinkLabel14 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel15 = New System.Windows.Forms.LinkLabel()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.LinkLabel6 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel4 = New System.Windows.Forms.LinkLabel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.WebE = New Microsoft.Web.WebView2.WinForms.WebView2()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LinkLabel12 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel10 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel9 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel8 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel22 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel21 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel20 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel18 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel17 = New System.Windows.Forms.LinkLabel()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Link_1 = New System.Windows.Forms.LinkLabel()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panelhide = New System.Windows.Forms.Panel()
        Me.Spread = New AxFPSpreadADO.AxfpSpread()
        Me.Sp1 = New AxFPSpreadADO.AxfpSpread()
        Me.spnn = New FarPoint.Win.Spread.FpSpread()
        Me.spnn_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.sp11 = New FarPoint.Win.Spread.FpSpread()
        Me.sp11_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.sp2 = New FarPoint.Win.Spread.FpSpread()
        Me.sp2_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.Fp1 = New FarPoint.Win.Spread.FpSpread()
        Me.Fp1_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.Edge_use = New System.Windows.Forms.CheckBox()
        Me.Panel_Lower = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.updatetext = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.MonthCalendar1 = New System.Windows.Forms.MonthCalendar()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.hs.SuspendLayout()
        Me.스케줄.SuspendLayout()
        Me.Panel_Ttile.SuspendLayout()
        Me.Up_information.SuspendLayout()
        CType(Me.Logo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.Weekday.SuspendLayout()
        Me.DateMove.SuspendLayout()
        CType(Me.DateBackground, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Title, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Max, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Min, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Icon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Rpanlel.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WebE, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panelhide.SuspendLayout()
        CType(Me.Spread, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sp1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spnn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spnn_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sp11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sp11_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sp2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sp2_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Fp1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Fp1_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Lower.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FlatColumnFooterRenderer1
        '
        FlatColumnFooterRenderer1.BackColor = System.Drawing.SystemColors.Control
        FlatColumnFooterRenderer1.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        FlatColumnFooterRenderer1.ForeColor = System.Drawing.SystemColors.ControlText
        FlatColumnFooterRenderer1.Name = "FlatColumnFooterRenderer1"
        FlatColumnFooterRenderer1.PictureZoomEffect = False
        FlatColumnFooterRenderer1.RightToLeft = System.Windows.Forms.RightToLeft.No
        FlatColumnFooterRenderer1.TextRotationAngle = 0R
        FlatColumnFooterRenderer1.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer1
        '
        EnhancedColumnHeaderRenderer1.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer1.Name = "EnhancedColumnHeaderRenderer1"
        EnhancedColumnHeaderRenderer1.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer1.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer1.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer1.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedColumnHeaderRenderer1.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer1.TextRotationAngle = 0R
        EnhancedColumnHeaderRenderer1.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer1
        '
        EnhancedRowHeaderRenderer1.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer1.Name = "EnhancedRowHeaderRenderer1"
        EnhancedRowHeaderRenderer1.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer1.PictureZoomEffect = False
        EnhancedRowHeaderRenderer1.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer1.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedRowHeaderRenderer1.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer1.TextRotationAngle = 0R
        EnhancedRowHeaderRenderer1.ZoomFactor = 1.0!
        '
        'FlatColumnFooterRenderer4
        '
        FlatColumnFooterRenderer4.BackColor = System.Drawing.SystemColors.Control
        FlatColumnFooterRenderer4.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        FlatColumnFooterRenderer4.ForeColor = System.Drawing.SystemColors.ControlText
        FlatColumnFooterRenderer4.Name = "FlatColumnFooterRenderer4"
        FlatColumnFooterRenderer4.PictureZoomEffect = False
        FlatColumnFooterRenderer4.RightToLeft = System.Windows.Forms.RightToLeft.No
        FlatColumnFooterRenderer4.TextRotationAngle = 0R
        FlatColumnFooterRenderer4.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer6
        '
        EnhancedColumnHeaderRenderer6.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer6.BackColor = System.Drawing.SystemColors.Control
        EnhancedColumnHeaderRenderer6.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedColumnHeaderRenderer6.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedColumnHeaderRenderer6.Name = "EnhancedColumnHeaderRenderer6"
        EnhancedColumnHeaderRenderer6.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer6.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer6.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer6.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer6.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedColumnHeaderRenderer6.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer6.TextRotationAngle = 0R
        EnhancedColumnHeaderRenderer6.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer6
        '
        EnhancedRowHeaderRenderer6.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer6.BackColor = System.Drawing.SystemColors.Control
        EnhancedRowHeaderRenderer6.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedRowHeaderRenderer6.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedRowHeaderRenderer6.Name = "EnhancedRowHeaderRenderer6"
        EnhancedRowHeaderRenderer6.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer6.PictureZoomEffect = False
        EnhancedRowHeaderRenderer6.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer6.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer6.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedRowHeaderRenderer6.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer6.TextRotationAngle = 0R
        EnhancedRowHeaderRenderer6.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer7
        '
        EnhancedColumnHeaderRenderer7.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer7.Name = "EnhancedColumnHeaderRenderer7"
        EnhancedColumnHeaderRenderer7.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer7.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer7.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer7.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedColumnHeaderRenderer7.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer7.TextRotationAngle = 0R
        EnhancedColumnHeaderRenderer7.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer7
        '
        EnhancedRowHeaderRenderer7.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer7.Name = "EnhancedRowHeaderRenderer7"
        EnhancedRowHeaderRenderer7.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer7.PictureZoomEffect = False
        EnhancedRowHeaderRenderer7.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer7.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedRowHeaderRenderer7.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer7.TextRotationAngle = 0R
        EnhancedRowHeaderRenderer7.ZoomFactor = 1.0!
        '
        'FlatColumnFooterRenderer2
        '
        FlatColumnFooterRenderer2.BackColor = System.Drawing.SystemColors.Control
        FlatColumnFooterRenderer2.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        FlatColumnFooterRenderer2.ForeColor = System.Drawing.SystemColors.ControlText
        FlatColumnFooterRenderer2.Name = "FlatColumnFooterRenderer2"
        FlatColumnFooterRenderer2.PictureZoomEffect = False
        FlatColumnFooterRenderer2.RightToLeft = System.Windows.Forms.RightToLeft.No
        FlatColumnFooterRenderer2.TextRotationAngle = 0R
        FlatColumnFooterRenderer2.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer2
        '
        EnhancedColumnHeaderRenderer2.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer2.BackColor = System.Drawing.SystemColors.Control
        EnhancedColumnHeaderRenderer2.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedColumnHeaderRenderer2.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedColumnHeaderRenderer2.Name = "EnhancedColumnHeaderRenderer2"
        EnhancedColumnHeaderRenderer2.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer2.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer2.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer2.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer2.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedColumnHeaderRenderer2.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer2.TextRotationAngle = 0R
        EnhancedColumnHeaderRenderer2.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer2
        '
        EnhancedRowHeaderRenderer2.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer2.BackColor = System.Drawing.SystemColors.Control
        EnhancedRowHeaderRenderer2.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedRowHeaderRenderer2.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedRowHeaderRenderer2.Name = "EnhancedRowHeaderRenderer2"
        EnhancedRowHeaderRenderer2.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer2.PictureZoomEffect = False
        EnhancedRowHeaderRenderer2.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer2.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer2.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedRowHeaderRenderer2.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer2.TextRotationAngle = 0R
        EnhancedRowHeaderRenderer2.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer3
        '
        EnhancedColumnHeaderRenderer3.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer3.Name = "EnhancedColumnHeaderRenderer3"
        EnhancedColumnHeaderRenderer3.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer3.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer3.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer3.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedColumnHeaderRenderer3.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer3.TextRotationAngle = 0R
        EnhancedColumnHeaderRenderer3.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer3
        '
        EnhancedRowHeaderRenderer3.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer3.Name = "EnhancedRowHeaderRenderer3"
        EnhancedRowHeaderRenderer3.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer3.PictureZoomEffect = False
        EnhancedRowHeaderRenderer3.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer3.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedRowHeaderRenderer3.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer3.TextRotationAngle = 0R
        EnhancedRowHeaderRenderer3.ZoomFactor = 1.0!
        '
        'FlatColumnFooterRenderer3
        '
        FlatColumnFooterRenderer3.BackColor = System.Drawing.SystemColors.Control
        FlatColumnFooterRenderer3.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        FlatColumnFooterRenderer3.ForeColor = System.Drawing.SystemColors.ControlText
        FlatColumnFooterRenderer3.Name = "FlatColumnFooterRenderer3"
        FlatColumnFooterRenderer3.PictureZoomEffect = False
        FlatColumnFooterRenderer3.RightToLeft = System.Windows.Forms.RightToLeft.No
        FlatColumnFooterRenderer3.TextRotationAngle = 0R
        FlatColumnFooterRenderer3.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer4
        '
        EnhancedColumnHeaderRenderer4.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer4.BackColor = System.Drawing.SystemColors.Control
        EnhancedColumnHeaderRenderer4.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedColumnHeaderRenderer4.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedColumnHeaderRenderer4.Name = "EnhancedColumnHeaderRenderer4"
        EnhancedColumnHeaderRenderer4.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer4.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer4.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer4.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer4.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedColumnHeaderRenderer4.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer4.TextRotationAngle = 0R
        EnhancedColumnHeaderRenderer4.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer4
        '
        EnhancedRowHeaderRenderer4.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer4.BackColor = System.Drawing.SystemColors.Control
        EnhancedRowHeaderRenderer4.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedRowHeaderRenderer4.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedRowHeaderRenderer4.Name = "EnhancedRowHeaderRenderer4"
        EnhancedRowHeaderRenderer4.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer4.PictureZoomEffect = False
        EnhancedRowHeaderRenderer4.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer4.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer4.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedRowHeaderRenderer4.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer4.TextRotationAngle = 0R
        EnhancedRowHeaderRenderer4.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer5
        '
        EnhancedColumnHeaderRenderer5.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer5.Name = "EnhancedColumnHeaderRenderer5"
        EnhancedColumnHeaderRenderer5.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer5.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer5.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer5.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedColumnHeaderRenderer5.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer5.TextRotationAngle = 0R
        EnhancedColumnHeaderRenderer5.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer5
        '
        EnhancedRowHeaderRenderer5.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer5.Name = "EnhancedRowHeaderRenderer5"
        EnhancedRowHeaderRenderer5.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer5.PictureZoomEffect = False
        EnhancedRowHeaderRenderer5.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer5.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedRowHeaderRenderer5.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer5.TextRotationAngle = 0R
        EnhancedRowHeaderRenderer5.ZoomFactor = 1.0!
        '
        'FlatColumnFooterRenderer5
        '
        FlatColumnFooterRenderer5.BackColor = System.Drawing.SystemColors.Control
        FlatColumnFooterRenderer5.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        FlatColumnFooterRenderer5.ForeColor = System.Drawing.SystemColors.ControlText
        FlatColumnFooterRenderer5.Name = "FlatColumnFooterRenderer5"
        FlatColumnFooterRenderer5.PictureZoomEffect = False
        FlatColumnFooterRenderer5.RightToLeft = System.Windows.Forms.RightToLeft.No
        FlatColumnFooterRenderer5.TextRotationAngle = 0R
        FlatColumnFooterRenderer5.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer8
        '
        EnhancedColumnHeaderRenderer8.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer8.BackColor = System.Drawing.SystemColors.Control
        EnhancedColumnHeaderRenderer8.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedColumnHeaderRenderer8.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedColumnHeaderRenderer8.Name = "EnhancedColumnHeaderRenderer8"
        EnhancedColumnHeaderRenderer8.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer8.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer8.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer8.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer8.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedColumnHeaderRenderer8.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer8.TextRotationAngle = 0R
        EnhancedColumnHeaderRenderer8.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer8
        '
        EnhancedRowHeaderRenderer8.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer8.BackColor = System.Drawing.SystemColors.Control
        EnhancedRowHeaderRenderer8.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedRowHeaderRenderer8.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedRowHeaderRenderer8.Name = "EnhancedRowHeaderRenderer8"
        EnhancedRowHeaderRenderer8.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer8.PictureZoomEffect = False
        EnhancedRowHeaderRenderer8.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer8.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer8.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedRowHeaderRenderer8.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer8.TextRotationAngle = 0R
        EnhancedRowHeaderRenderer8.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer9
        '
        EnhancedColumnHeaderRenderer9.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer9.Name = "EnhancedColumnHeaderRenderer9"
        EnhancedColumnHeaderRenderer9.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer9.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer9.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer9.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedColumnHeaderRenderer9.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer9.TextRotationAngle = 0R
        EnhancedColumnHeaderRenderer9.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer9
        '
        EnhancedRowHeaderRenderer9.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer9.Name = "EnhancedRowHeaderRenderer9"
        EnhancedRowHeaderRenderer9.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer9.PictureZoomEffect = False
        EnhancedRowHeaderRenderer9.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer9.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedRowHeaderRenderer9.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer9.TextRotationAngle = 0R
        EnhancedRowHeaderRenderer9.ZoomFactor = 1.0!
        '
        'FlatColumnFooterRenderer6
        '
        FlatColumnFooterRenderer6.BackColor = System.Drawing.SystemColors.Control
        FlatColumnFooterRenderer6.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        FlatColumnFooterRenderer6.ForeColor = System.Drawing.SystemColors.ControlText
        FlatColumnFooterRenderer6.Name = "FlatColumnFooterRenderer6"
        FlatColumnFooterRenderer6.PictureZoomEffect = False
        FlatColumnFooterRenderer6.RightToLeft = System.Windows.Forms.RightToLeft.No
        FlatColumnFooterRenderer6.TextRotationAngle = 0R
        FlatColumnFooterRenderer6.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer10
        '
        EnhancedColumnHeaderRenderer10.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer10.BackColor = System.Drawing.SystemColors.Control
        EnhancedColumnHeaderRenderer10.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedColumnHeaderRenderer10.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedColumnHeaderRenderer10.Name = "EnhancedColumnHeaderRenderer10"
        EnhancedColumnHeaderRenderer10.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer10.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer10.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer10.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer10.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedColumnHeaderRenderer10.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer10.TextRotationAngle = 0R
        EnhancedColumnHeaderRenderer10.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer10
        '
        EnhancedRowHeaderRenderer10.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer10.BackColor = System.Drawing.SystemColors.Control
        EnhancedRowHeaderRenderer10.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedRowHeaderRenderer10.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedRowHeaderRenderer10.Name = "EnhancedRowHeaderRenderer10"
        EnhancedRowHeaderRenderer10.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer10.PictureZoomEffect = False
        EnhancedRowHeaderRenderer10.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer10.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer10.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedRowHeaderRenderer10.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer10.TextRotationAngle = 0R
        EnhancedRowHeaderRenderer10.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer11
        '
        EnhancedColumnHeaderRenderer11.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer11.Name = "EnhancedColumnHeaderRenderer11"
        EnhancedColumnHeaderRenderer11.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer11.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer11.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer11.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedColumnHeaderRenderer11.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer11.TextRotationAngle = 0R
        EnhancedColumnHeaderRenderer11.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer11
        '
        EnhancedRowHeaderRenderer11.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer11.Name = "EnhancedRowHeaderRenderer11"
        EnhancedRowHeaderRenderer11.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer11.PictureZoomEffect = False
        EnhancedRowHeaderRenderer11.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer11.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedRowHeaderRenderer11.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer11.TextRotationAngle = 0R
        EnhancedRowHeaderRenderer11.ZoomFactor = 1.0!
        '
        'FlatColumnFooterRenderer7
        '
        FlatColumnFooterRenderer7.BackColor = System.Drawing.SystemColors.Control
        FlatColumnFooterRenderer7.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        FlatColumnFooterRenderer7.ForeColor = System.Drawing.SystemColors.ControlText
        FlatColumnFooterRenderer7.Name = "FlatColumnFooterRenderer7"
        FlatColumnFooterRenderer7.PictureZoomEffect = False
        FlatColumnFooterRenderer7.RightToLeft = System.Windows.Forms.RightToLeft.No
        FlatColumnFooterRenderer7.TextRotationAngle = 0R
        FlatColumnFooterRenderer7.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer12
        '
        EnhancedColumnHeaderRenderer12.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer12.BackColor = System.Drawing.SystemColors.Control
        EnhancedColumnHeaderRenderer12.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedColumnHeaderRenderer12.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedColumnHeaderRenderer12.Name = "EnhancedColumnHeaderRenderer12"
        EnhancedColumnHeaderRenderer12.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer12.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer12.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer12.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer12.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedColumnHeaderRenderer12.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer12.TextRotationAngle = 0R
        EnhancedColumnHeaderRenderer12.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer12
        '
        EnhancedRowHeaderRenderer12.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer12.BackColor = System.Drawing.SystemColors.Control
        EnhancedRowHeaderRenderer12.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedRowHeaderRenderer12.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedRowHeaderRenderer12.Name = "EnhancedRowHeaderRenderer12"
        EnhancedRowHeaderRenderer12.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer12.PictureZoomEffect = False
        EnhancedRowHeaderRenderer12.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer12.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer12.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedRowHeaderRenderer12.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer12.TextRotationAngle = 0R
        EnhancedRowHeaderRenderer12.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer13
        '
        EnhancedColumnHeaderRenderer13.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer13.Name = "EnhancedColumnHeaderRenderer13"
        EnhancedColumnHeaderRenderer13.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer13.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer13.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer13.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedColumnHeaderRenderer13.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer13.TextRotationAngle = 0R
        EnhancedColumnHeaderRenderer13.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer13
        '
        EnhancedRowHeaderRenderer13.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer13.Name = "EnhancedRowHeaderRenderer13"
        EnhancedRowHeaderRenderer13.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer13.PictureZoomEffect = False
        EnhancedRowHeaderRenderer13.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer13.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedRowHeaderRenderer13.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer13.TextRotationAngle = 0R
        EnhancedRowHeaderRenderer13.ZoomFactor = 1.0!
        '
        'FlatColumnFooterRenderer8
        '
        FlatColumnFooterRenderer8.BackColor = System.Drawing.SystemColors.Control
        FlatColumnFooterRenderer8.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        FlatColumnFooterRenderer8.ForeColor = System.Drawing.SystemColors.ControlText
        FlatColumnFooterRenderer8.Name = "FlatColumnFooterRenderer8"
        FlatColumnFooterRenderer8.PictureZoomEffect = False
        FlatColumnFooterRenderer8.RightToLeft = System.Windows.Forms.RightToLeft.No
        FlatColumnFooterRenderer8.TextRotationAngle = 0R
        FlatColumnFooterRenderer8.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer14
        '
        EnhancedColumnHeaderRenderer14.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer14.BackColor = System.Drawing.SystemColors.Control
        EnhancedColumnHeaderRenderer14.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedColumnHeaderRenderer14.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedColumnHeaderRenderer14.Name = "EnhancedColumnHeaderRenderer14"
        EnhancedColumnHeaderRenderer14.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer14.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer14.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer14.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedColumnHeaderRenderer14.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedColumnHeaderRenderer14.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedColumnHeaderRenderer14.TextRotationAngle = 0R
        EnhancedColumnHeaderRenderer14.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer14
        '
        EnhancedRowHeaderRenderer14.ActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer14.BackColor = System.Drawing.SystemColors.Control
        EnhancedRowHeaderRenderer14.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedRowHeaderRenderer14.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedRowHeaderRenderer14.Name = "EnhancedRowHeaderRenderer14"
        EnhancedRowHeaderRenderer14.NormalGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer14.PictureZoomEffect = False
        EnhancedRowHeaderRenderer14.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer14.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(186, 234, 253)
        EnhancedRowHeaderRenderer14.SelectedBackgroundColor = System.Drawing.Color.FromArgb(223, 240, 248)
        EnhancedRowHeaderRenderer14.SelectedGridLineColor = System.Drawing.Color.FromArgb(230, 230, 230)
        EnhancedRowHeaderRenderer14.TextRotationAngle = 0R
        EnhancedRowHeaderRenderer14.ZoomFactor = 1.0!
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
        InitializeComponentPart12()
        InitializeComponentPart13()
        InitializeComponentPart14()
        InitializeComponentPart15()
        InitializeComponentPart16()
        InitializeComponentPart17()
        InitializeComponentPart18()
        InitializeComponentPart19()
        InitializeComponentPart20()
        InitializeComponentPart21()
        InitializeComponentPart22()
        InitializeComponentPart23()
        InitializeComponentPart24()
        InitializeComponentPart25()
        InitializeComponentPart26()
        InitializeComponentPart27()
        InitializeComponentPart28()
        InitializeComponentPart29()
        InitializeComponentPart30()
        InitializeComponentPart31()
        InitializeComponentPart32()
        InitializeComponentPart33()
        InitializeComponentPart34()
        InitializeComponentPart35()
        InitializeComponentPart36()
    End Sub
End Class
