Partial Class Form_2start
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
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
        Dim FlatColumnFooterRenderer9 As FarPoint.Win.Spread.CellType.FlatColumnFooterRenderer = New FarPoint.Win.Spread.CellType.FlatColumnFooterRenderer()
        Dim EnhancedColumnHeaderRenderer15 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer15 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer16 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer16 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim ComplexBorderSide1 As FarPoint.Win.ComplexBorderSide = New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.DoubleLine)
        Dim ComplexBorder1 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(ComplexBorderSide1)
        Dim ComplexBorderSide2 As FarPoint.Win.ComplexBorderSide = New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.DoubleLine)
        Dim ComplexBorder2 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(ComplexBorderSide2)
        Dim ComplexBorderSide3 As FarPoint.Win.ComplexBorderSide = New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.DoubleLine)
        Dim ComplexBorder3 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(ComplexBorderSide3)
        Dim ComplexBorderSide4 As FarPoint.Win.ComplexBorderSide = New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.DoubleLine)
        Dim ComplexBorder4 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(ComplexBorderSide4)
        Dim BevelBorder1 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Lowered)
        Dim BevelBorder2 As FarPoint.Win.BevelBorder = New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Raised)
        Dim CompoundBorder1 As FarPoint.Win.CompoundBorder = New FarPoint.Win.CompoundBorder(BevelBorder1, BevelBorder2)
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.p10 = New System.Windows.Forms.LinkLabel()
        Me.p9 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel6 = New System.Windows.Forms.LinkLabel()
        Me.p8 = New System.Windows.Forms.LinkLabel()
        Me.p7 = New System.Windows.Forms.LinkLabel()
        Me.p6 = New System.Windows.Forms.LinkLabel()
        Me.p3 = New System.Windows.Forms.LinkLabel()
        Me.p4 = New System.Windows.Forms.LinkLabel()
        Me.p5 = New System.Windows.Forms.LinkLabel()
        Me.p2 = New System.Windows.Forms.LinkLabel()
        Me.p1 = New System.Windows.Forms.LinkLabel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.B_17 = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.MYINFO = New System.Windows.Forms.Panel()
        Me.school = New System.Windows.Forms.Label()
        Me.내아이디라벨 = New System.Windows.Forms.Label()
        Me.B_16 = New System.Windows.Forms.Button()
        Me.B_15 = New System.Windows.Forms.Button()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.B_12 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.B_11 = New System.Windows.Forms.Button()
        Me.B_13 = New System.Windows.Forms.Button()
        Me.PictureBox_Title = New System.Windows.Forms.PictureBox()
        Me.B_14 = New System.Windows.Forms.Button()
        Me.PictureBox_Max = New System.Windows.Forms.PictureBox()
        Me.PictureBox_Close = New System.Windows.Forms.PictureBox()
        Me.PictureBox_Min = New System.Windows.Forms.PictureBox()
        Me.PictureBox_Icon = New System.Windows.Forms.PictureBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.my_email = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.행동발달 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Panel_OutLine = New System.Windows.Forms.Panel()
        Me.교과발달 = New System.Windows.Forms.Panel()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Fp2 = New FarPoint.Win.Spread.FpSpread()
        Me.Fp2_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel()
        Me.c3 = New System.Windows.Forms.LinkLabel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.c4 = New System.Windows.Forms.LinkLabel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.k10 = New System.Windows.Forms.LinkLabel()
        Me.k9 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel10 = New System.Windows.Forms.LinkLabel()
        Me.k8 = New System.Windows.Forms.LinkLabel()
        Me.k7 = New System.Windows.Forms.LinkLabel()
        Me.k6 = New System.Windows.Forms.LinkLabel()
        Me.k3 = New System.Windows.Forms.LinkLabel()
        Me.k4 = New System.Windows.Forms.LinkLabel()
        Me.k5 = New System.Windows.Forms.LinkLabel()
        Me.k2 = New System.Windows.Forms.LinkLabel()
        Me.k1 = New System.Windows.Forms.LinkLabel()
        Me.c5 = New System.Windows.Forms.LinkLabel()
        Me.c2 = New System.Windows.Forms.LinkLabel()
        Me.c1 = New System.Windows.Forms.LinkLabel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.저장 = New System.Windows.Forms.Label()
        Me.Fp1 = New FarPoint.Win.Spread.FpSpread()
        Me.Fp1_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.Serch = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.창의적 = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.MAIN = New System.Windows.Forms.Panel()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button99 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LEFT2 = New System.Windows.Forms.Panel()
        Me.Panel_Lower = New System.Windows.Forms.Panel()
        Me.updatetext = New System.Windows.Forms.Label()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Jin = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.sel30 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.sel40 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.hs.SuspendLayout()
        Me.스케줄.SuspendLayout()
        Me.Panel_Ttile.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.MYINFO.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Title, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Max, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Min, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Icon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.행동발달.SuspendLayout()
        Me.Panel_OutLine.SuspendLayout()
        Me.교과발달.SuspendLayout()
        CType(Me.Fp2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Fp2_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.Fp1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Fp1_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.창의적.SuspendLayout()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MAIN.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Lower.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Jin.SuspendLayout()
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
        FlatColumnFooterRenderer1.TextRotationAngle = 0.0R
        FlatColumnFooterRenderer1.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer1
        '
        EnhancedColumnHeaderRenderer1.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer1.Name = "EnhancedColumnHeaderRenderer1"
        EnhancedColumnHeaderRenderer1.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer1.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer1.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer1.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer1.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer1.TextRotationAngle = 0.0R
        EnhancedColumnHeaderRenderer1.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer1
        '
        EnhancedRowHeaderRenderer1.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer1.Name = "EnhancedRowHeaderRenderer1"
        EnhancedRowHeaderRenderer1.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer1.PictureZoomEffect = False
        EnhancedRowHeaderRenderer1.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer1.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer1.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer1.TextRotationAngle = 0.0R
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
        FlatColumnFooterRenderer4.TextRotationAngle = 0.0R
        FlatColumnFooterRenderer4.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer6
        '
        EnhancedColumnHeaderRenderer6.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer6.BackColor = System.Drawing.SystemColors.Control
        EnhancedColumnHeaderRenderer6.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedColumnHeaderRenderer6.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedColumnHeaderRenderer6.Name = "EnhancedColumnHeaderRenderer6"
        EnhancedColumnHeaderRenderer6.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer6.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer6.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer6.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer6.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer6.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer6.TextRotationAngle = 0.0R
        EnhancedColumnHeaderRenderer6.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer6
        '
        EnhancedRowHeaderRenderer6.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer6.BackColor = System.Drawing.SystemColors.Control
        EnhancedRowHeaderRenderer6.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedRowHeaderRenderer6.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedRowHeaderRenderer6.Name = "EnhancedRowHeaderRenderer6"
        EnhancedRowHeaderRenderer6.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer6.PictureZoomEffect = False
        EnhancedRowHeaderRenderer6.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer6.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer6.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer6.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer6.TextRotationAngle = 0.0R
        EnhancedRowHeaderRenderer6.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer7
        '
        EnhancedColumnHeaderRenderer7.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer7.Name = "EnhancedColumnHeaderRenderer7"
        EnhancedColumnHeaderRenderer7.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer7.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer7.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer7.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer7.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer7.TextRotationAngle = 0.0R
        EnhancedColumnHeaderRenderer7.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer7
        '
        EnhancedRowHeaderRenderer7.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer7.Name = "EnhancedRowHeaderRenderer7"
        EnhancedRowHeaderRenderer7.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer7.PictureZoomEffect = False
        EnhancedRowHeaderRenderer7.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer7.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer7.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer7.TextRotationAngle = 0.0R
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
        FlatColumnFooterRenderer2.TextRotationAngle = 0.0R
        FlatColumnFooterRenderer2.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer2
        '
        EnhancedColumnHeaderRenderer2.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer2.BackColor = System.Drawing.SystemColors.Control
        EnhancedColumnHeaderRenderer2.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedColumnHeaderRenderer2.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedColumnHeaderRenderer2.Name = "EnhancedColumnHeaderRenderer2"
        EnhancedColumnHeaderRenderer2.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer2.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer2.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer2.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer2.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer2.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer2.TextRotationAngle = 0.0R
        EnhancedColumnHeaderRenderer2.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer2
        '
        EnhancedRowHeaderRenderer2.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer2.BackColor = System.Drawing.SystemColors.Control
        EnhancedRowHeaderRenderer2.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedRowHeaderRenderer2.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedRowHeaderRenderer2.Name = "EnhancedRowHeaderRenderer2"
        EnhancedRowHeaderRenderer2.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer2.PictureZoomEffect = False
        EnhancedRowHeaderRenderer2.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer2.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer2.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer2.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer2.TextRotationAngle = 0.0R
        EnhancedRowHeaderRenderer2.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer3
        '
        EnhancedColumnHeaderRenderer3.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer3.Name = "EnhancedColumnHeaderRenderer3"
        EnhancedColumnHeaderRenderer3.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer3.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer3.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer3.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer3.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer3.TextRotationAngle = 0.0R
        EnhancedColumnHeaderRenderer3.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer3
        '
        EnhancedRowHeaderRenderer3.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer3.Name = "EnhancedRowHeaderRenderer3"
        EnhancedRowHeaderRenderer3.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer3.PictureZoomEffect = False
        EnhancedRowHeaderRenderer3.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer3.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer3.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer3.TextRotationAngle = 0.0R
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
        FlatColumnFooterRenderer3.TextRotationAngle = 0.0R
        FlatColumnFooterRenderer3.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer4
        '
        EnhancedColumnHeaderRenderer4.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer4.BackColor = System.Drawing.SystemColors.Control
        EnhancedColumnHeaderRenderer4.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedColumnHeaderRenderer4.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedColumnHeaderRenderer4.Name = "EnhancedColumnHeaderRenderer4"
        EnhancedColumnHeaderRenderer4.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer4.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer4.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer4.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer4.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer4.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer4.TextRotationAngle = 0.0R
        EnhancedColumnHeaderRenderer4.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer4
        '
        EnhancedRowHeaderRenderer4.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer4.BackColor = System.Drawing.SystemColors.Control
        EnhancedRowHeaderRenderer4.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedRowHeaderRenderer4.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedRowHeaderRenderer4.Name = "EnhancedRowHeaderRenderer4"
        EnhancedRowHeaderRenderer4.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer4.PictureZoomEffect = False
        EnhancedRowHeaderRenderer4.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer4.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer4.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer4.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer4.TextRotationAngle = 0.0R
        EnhancedRowHeaderRenderer4.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer5
        '
        EnhancedColumnHeaderRenderer5.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer5.Name = "EnhancedColumnHeaderRenderer5"
        EnhancedColumnHeaderRenderer5.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer5.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer5.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer5.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer5.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer5.TextRotationAngle = 0.0R
        EnhancedColumnHeaderRenderer5.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer5
        '
        EnhancedRowHeaderRenderer5.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer5.Name = "EnhancedRowHeaderRenderer5"
        EnhancedRowHeaderRenderer5.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer5.PictureZoomEffect = False
        EnhancedRowHeaderRenderer5.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer5.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer5.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer5.TextRotationAngle = 0.0R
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
        FlatColumnFooterRenderer5.TextRotationAngle = 0.0R
        FlatColumnFooterRenderer5.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer8
        '
        EnhancedColumnHeaderRenderer8.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer8.BackColor = System.Drawing.SystemColors.Control
        EnhancedColumnHeaderRenderer8.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedColumnHeaderRenderer8.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedColumnHeaderRenderer8.Name = "EnhancedColumnHeaderRenderer8"
        EnhancedColumnHeaderRenderer8.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer8.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer8.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer8.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer8.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer8.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer8.TextRotationAngle = 0.0R
        EnhancedColumnHeaderRenderer8.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer8
        '
        EnhancedRowHeaderRenderer8.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer8.BackColor = System.Drawing.SystemColors.Control
        EnhancedRowHeaderRenderer8.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedRowHeaderRenderer8.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedRowHeaderRenderer8.Name = "EnhancedRowHeaderRenderer8"
        EnhancedRowHeaderRenderer8.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer8.PictureZoomEffect = False
        EnhancedRowHeaderRenderer8.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer8.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer8.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer8.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer8.TextRotationAngle = 0.0R
        EnhancedRowHeaderRenderer8.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer9
        '
        EnhancedColumnHeaderRenderer9.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer9.Name = "EnhancedColumnHeaderRenderer9"
        EnhancedColumnHeaderRenderer9.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer9.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer9.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer9.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer9.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer9.TextRotationAngle = 0.0R
        EnhancedColumnHeaderRenderer9.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer9
        '
        EnhancedRowHeaderRenderer9.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer9.Name = "EnhancedRowHeaderRenderer9"
        EnhancedRowHeaderRenderer9.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer9.PictureZoomEffect = False
        EnhancedRowHeaderRenderer9.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer9.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer9.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer9.TextRotationAngle = 0.0R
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
        FlatColumnFooterRenderer6.TextRotationAngle = 0.0R
        FlatColumnFooterRenderer6.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer10
        '
        EnhancedColumnHeaderRenderer10.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer10.BackColor = System.Drawing.SystemColors.Control
        EnhancedColumnHeaderRenderer10.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedColumnHeaderRenderer10.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedColumnHeaderRenderer10.Name = "EnhancedColumnHeaderRenderer10"
        EnhancedColumnHeaderRenderer10.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer10.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer10.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer10.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer10.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer10.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer10.TextRotationAngle = 0.0R
        EnhancedColumnHeaderRenderer10.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer10
        '
        EnhancedRowHeaderRenderer10.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer10.BackColor = System.Drawing.SystemColors.Control
        EnhancedRowHeaderRenderer10.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedRowHeaderRenderer10.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedRowHeaderRenderer10.Name = "EnhancedRowHeaderRenderer10"
        EnhancedRowHeaderRenderer10.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer10.PictureZoomEffect = False
        EnhancedRowHeaderRenderer10.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer10.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer10.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer10.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer10.TextRotationAngle = 0.0R
        EnhancedRowHeaderRenderer10.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer11
        '
        EnhancedColumnHeaderRenderer11.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer11.Name = "EnhancedColumnHeaderRenderer11"
        EnhancedColumnHeaderRenderer11.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer11.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer11.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer11.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer11.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer11.TextRotationAngle = 0.0R
        EnhancedColumnHeaderRenderer11.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer11
        '
        EnhancedRowHeaderRenderer11.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer11.Name = "EnhancedRowHeaderRenderer11"
        EnhancedRowHeaderRenderer11.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer11.PictureZoomEffect = False
        EnhancedRowHeaderRenderer11.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer11.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer11.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer11.TextRotationAngle = 0.0R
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
        FlatColumnFooterRenderer7.TextRotationAngle = 0.0R
        FlatColumnFooterRenderer7.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer12
        '
        EnhancedColumnHeaderRenderer12.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer12.BackColor = System.Drawing.SystemColors.Control
        EnhancedColumnHeaderRenderer12.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedColumnHeaderRenderer12.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedColumnHeaderRenderer12.Name = "EnhancedColumnHeaderRenderer12"
        EnhancedColumnHeaderRenderer12.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer12.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer12.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer12.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer12.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer12.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer12.TextRotationAngle = 0.0R
        EnhancedColumnHeaderRenderer12.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer12
        '
        EnhancedRowHeaderRenderer12.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer12.BackColor = System.Drawing.SystemColors.Control
        EnhancedRowHeaderRenderer12.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedRowHeaderRenderer12.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedRowHeaderRenderer12.Name = "EnhancedRowHeaderRenderer12"
        EnhancedRowHeaderRenderer12.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer12.PictureZoomEffect = False
        EnhancedRowHeaderRenderer12.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer12.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer12.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer12.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer12.TextRotationAngle = 0.0R
        EnhancedRowHeaderRenderer12.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer13
        '
        EnhancedColumnHeaderRenderer13.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer13.Name = "EnhancedColumnHeaderRenderer13"
        EnhancedColumnHeaderRenderer13.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer13.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer13.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer13.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer13.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer13.TextRotationAngle = 0.0R
        EnhancedColumnHeaderRenderer13.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer13
        '
        EnhancedRowHeaderRenderer13.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer13.Name = "EnhancedRowHeaderRenderer13"
        EnhancedRowHeaderRenderer13.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer13.PictureZoomEffect = False
        EnhancedRowHeaderRenderer13.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer13.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer13.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer13.TextRotationAngle = 0.0R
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
        FlatColumnFooterRenderer8.TextRotationAngle = 0.0R
        FlatColumnFooterRenderer8.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer14
        '
        EnhancedColumnHeaderRenderer14.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer14.BackColor = System.Drawing.SystemColors.Control
        EnhancedColumnHeaderRenderer14.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedColumnHeaderRenderer14.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedColumnHeaderRenderer14.Name = "EnhancedColumnHeaderRenderer14"
        EnhancedColumnHeaderRenderer14.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer14.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer14.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer14.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer14.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer14.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer14.TextRotationAngle = 0.0R
        EnhancedColumnHeaderRenderer14.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer14
        '
        EnhancedRowHeaderRenderer14.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer14.BackColor = System.Drawing.SystemColors.Control
        EnhancedRowHeaderRenderer14.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedRowHeaderRenderer14.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedRowHeaderRenderer14.Name = "EnhancedRowHeaderRenderer14"
        EnhancedRowHeaderRenderer14.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer14.PictureZoomEffect = False
        EnhancedRowHeaderRenderer14.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer14.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer14.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer14.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer14.TextRotationAngle = 0.0R
        EnhancedRowHeaderRenderer14.ZoomFactor = 1.0!
        '
        'FlatColumnFooterRenderer9
        '
        FlatColumnFooterRenderer9.BackColor = System.Drawing.SystemColors.Control
        FlatColumnFooterRenderer9.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        FlatColumnFooterRenderer9.ForeColor = System.Drawing.SystemColors.ControlText
        FlatColumnFooterRenderer9.Name = "FlatColumnFooterRenderer9"
        FlatColumnFooterRenderer9.PictureZoomEffect = False
        FlatColumnFooterRenderer9.RightToLeft = System.Windows.Forms.RightToLeft.No
        FlatColumnFooterRenderer9.TextRotationAngle = 0.0R
        FlatColumnFooterRenderer9.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer15
        '
        EnhancedColumnHeaderRenderer15.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer15.BackColor = System.Drawing.SystemColors.Control
        EnhancedColumnHeaderRenderer15.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedColumnHeaderRenderer15.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedColumnHeaderRenderer15.Name = "EnhancedColumnHeaderRenderer15"
        EnhancedColumnHeaderRenderer15.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer15.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer15.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer15.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer15.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer15.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer15.TextRotationAngle = 0.0R
        EnhancedColumnHeaderRenderer15.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer15
        '
        EnhancedRowHeaderRenderer15.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer15.BackColor = System.Drawing.SystemColors.Control
        EnhancedRowHeaderRenderer15.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedRowHeaderRenderer15.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedRowHeaderRenderer15.Name = "EnhancedRowHeaderRenderer15"
        EnhancedRowHeaderRenderer15.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer15.PictureZoomEffect = False
        EnhancedRowHeaderRenderer15.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer15.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer15.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer15.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer15.TextRotationAngle = 0.0R
        EnhancedRowHeaderRenderer15.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer16
        '
        EnhancedColumnHeaderRenderer16.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer16.Name = "EnhancedColumnHeaderRenderer16"
        EnhancedColumnHeaderRenderer16.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer16.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer16.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer16.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer16.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer16.TextRotationAngle = 0.0R
        EnhancedColumnHeaderRenderer16.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer16
        '
        EnhancedRowHeaderRenderer16.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer16.Name = "EnhancedRowHeaderRenderer16"
        EnhancedRowHeaderRenderer16.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer16.PictureZoomEffect = False
        EnhancedRowHeaderRenderer16.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer16.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer16.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer16.TextRotationAngle = 0.0R
        EnhancedRowHeaderRenderer16.ZoomFactor = 1.0!
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'hs
        '
        Me.hs.BackColor = System.Drawing.Color.White
        Me.hs.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.hs.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.hs.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SEL10, Me.ToolStripSeparator3, Me.SEL20, Me.ToolStripSeparator1})
        Me.hs.Name = "ContextMenuStrip2"
        Me.hs.Size = New System.Drawing.Size(272, 68)
        '
        'SEL10
        '
        Me.SEL10.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.SEL10.ForeColor = System.Drawing.Color.Black
        Me.SEL10.Image = Global.My.Resources.Resources.han
        Me.SEL10.Name = "SEL10"
        Me.SEL10.Size = New System.Drawing.Size(271, 26)
        Me.SEL10.Text = "HWP 또는 PDF 가정통신문 불러오기"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(268, 6)
        '
        'SEL20
        '
        Me.SEL20.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.SEL20.ForeColor = System.Drawing.Color.Black
        Me.SEL20.Image = Resource_Messenger.explor
        Me.SEL20.Name = "SEL20"
        Me.SEL20.Size = New System.Drawing.Size(271, 26)
        Me.SEL20.Text = "웹게시판 가정통신문 만들기 "
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(268, 6)
        Me.ToolStripSeparator1.Visible = False
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog1"
        '
        '스케줄
        '
        Me.스케줄.BackColor = System.Drawing.Color.White
        Me.스케줄.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.스케줄.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.스케줄.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2, Me.학부모상담, Me.ToolStripSeparator5, Me.학부모녹색, Me.ToolStripSeparator4})
        Me.스케줄.Name = "ContextMenuStrip2"
        Me.스케줄.Size = New System.Drawing.Size(233, 66)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(229, 6)
        '
        '학부모상담
        '
        Me.학부모상담.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.학부모상담.ForeColor = System.Drawing.Color.Black
        Me.학부모상담.Name = "학부모상담"
        Me.학부모상담.Size = New System.Drawing.Size(232, 22)
        Me.학부모상담.Text = "학부모 상담 스케줄"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(229, 6)
        '
        '학부모녹색
        '
        Me.학부모녹색.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.학부모녹색.ForeColor = System.Drawing.Color.Black
        Me.학부모녹색.Name = "학부모녹색"
        Me.학부모녹색.Size = New System.Drawing.Size(232, 22)
        Me.학부모녹색.Text = "학부모 녹색(교통봉사) 스케줄"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(229, 6)
        '
        'Panel_Ttile
        '
        Me.Panel_Ttile.BackColor = System.Drawing.Color.White
        Me.Panel_Ttile.BackgroundImage = Resource_Messenger.background_sentence
        Me.Panel_Ttile.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel_Ttile.Controls.Add(Me.Label2)
        Me.Panel_Ttile.Controls.Add(Me.Panel5)
        Me.Panel_Ttile.Controls.Add(Me.Panel4)
        Me.Panel_Ttile.Controls.Add(Me.B_17)
        Me.Panel_Ttile.Controls.Add(Me.Panel3)
        Me.Panel_Ttile.Controls.Add(Me.MYINFO)
        Me.Panel_Ttile.Controls.Add(Me.B_16)
        Me.Panel_Ttile.Controls.Add(Me.B_15)
        Me.Panel_Ttile.Controls.Add(Me.PictureBox3)
        Me.Panel_Ttile.Controls.Add(Me.B_12)
        Me.Panel_Ttile.Controls.Add(Me.Button18)
        Me.Panel_Ttile.Controls.Add(Me.Button17)
        Me.Panel_Ttile.Controls.Add(Me.Button16)
        Me.Panel_Ttile.Controls.Add(Me.B_11)
        Me.Panel_Ttile.Controls.Add(Me.B_13)
        Me.Panel_Ttile.Controls.Add(Me.PictureBox_Title)
        Me.Panel_Ttile.Controls.Add(Me.B_14)
        Me.Panel_Ttile.Controls.Add(Me.PictureBox_Max)
        Me.Panel_Ttile.Controls.Add(Me.PictureBox_Close)
        Me.Panel_Ttile.Controls.Add(Me.PictureBox_Min)
        Me.Panel_Ttile.Controls.Add(Me.PictureBox_Icon)
        Me.Panel_Ttile.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Ttile.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Ttile.Name = "Panel_Ttile"
        Me.Panel_Ttile.Size = New System.Drawing.Size(1542, 628)
        Me.Panel_Ttile.TabIndex = 116
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label2.Location = New System.Drawing.Point(26, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(139, 17)
        Me.Label2.TabIndex = 2197
        Me.Label2.Text = "help@mail.example"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.Transparent
        Me.Panel5.Controls.Add(Me.p10)
        Me.Panel5.Controls.Add(Me.p9)
        Me.Panel5.Controls.Add(Me.LinkLabel6)
        Me.Panel5.Controls.Add(Me.p8)
        Me.Panel5.Controls.Add(Me.p7)
        Me.Panel5.Controls.Add(Me.p6)
        Me.Panel5.Controls.Add(Me.p3)
        Me.Panel5.Controls.Add(Me.p4)
        Me.Panel5.Controls.Add(Me.p5)
        Me.Panel5.Controls.Add(Me.p2)
        Me.Panel5.Controls.Add(Me.p1)
        Me.Panel5.Location = New System.Drawing.Point(11, 76)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(561, 37)
        Me.Panel5.TabIndex = 2195
        '
        'p10
        '
        Me.p10.AutoSize = True
        Me.p10.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.p10.ForeColor = System.Drawing.Color.White
        Me.p10.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.p10.LinkColor = System.Drawing.Color.White
        Me.p10.Location = New System.Drawing.Point(460, 10)
        Me.p10.Margin = New System.Windows.Forms.Padding(3)
        Me.p10.Name = "p10"
        Me.p10.Size = New System.Drawing.Size(34, 17)
        Me.p10.TabIndex = 2186
        Me.p10.TabStop = True
        Me.p10.Text = "국어"
        '
        'p9
        '
        Me.p9.AutoSize = True
        Me.p9.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.p9.ForeColor = System.Drawing.Color.White
        Me.p9.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.p9.LinkColor = System.Drawing.Color.White
        Me.p9.Location = New System.Drawing.Point(410, 10)
        Me.p9.Margin = New System.Windows.Forms.Padding(3)
        Me.p9.Name = "p9"
        Me.p9.Size = New System.Drawing.Size(34, 17)
        Me.p9.TabIndex = 2185
        Me.p9.TabStop = True
        Me.p9.Text = "국어"
        '
        'LinkLabel6
        '
        Me.LinkLabel6.AutoSize = True
        Me.LinkLabel6.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LinkLabel6.Location = New System.Drawing.Point(4000, 8)
        Me.LinkLabel6.Margin = New System.Windows.Forms.Padding(3)
        Me.LinkLabel6.Name = "LinkLabel6"
        Me.LinkLabel6.Size = New System.Drawing.Size(29, 12)
        Me.LinkLabel6.TabIndex = 2184
        Me.LinkLabel6.TabStop = True
        Me.LinkLabel6.Text = "국어"
        '
        'p8
        '
        Me.p8.AutoSize = True
        Me.p8.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.p8.ForeColor = System.Drawing.Color.White
        Me.p8.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.p8.LinkColor = System.Drawing.Color.White
        Me.p8.Location = New System.Drawing.Point(360, 10)
        Me.p8.Margin = New System.Windows.Forms.Padding(3)
        Me.p8.Name = "p8"
        Me.p8.Size = New System.Drawing.Size(34, 17)
        Me.p8.TabIndex = 2183
        Me.p8.TabStop = True
        Me.p8.Text = "국어"
        '
        'p7
        '
        Me.p7.AutoSize = True
        Me.p7.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.p7.ForeColor = System.Drawing.Color.White
        Me.p7.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.p7.LinkColor = System.Drawing.Color.White
        Me.p7.Location = New System.Drawing.Point(310, 10)
        Me.p7.Margin = New System.Windows.Forms.Padding(3)
        Me.p7.Name = "p7"
        Me.p7.Size = New System.Drawing.Size(34, 17)
        Me.p7.TabIndex = 2182
        Me.p7.TabStop = True
        Me.p7.Text = "국어"
        '
        'p6
        '
        Me.p6.AutoSize = True
        Me.p6.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.p6.ForeColor = System.Drawing.Color.White
        Me.p6.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.p6.LinkColor = System.Drawing.Color.White
        Me.p6.Location = New System.Drawing.Point(260, 10)
        Me.p6.Margin = New System.Windows.Forms.Padding(3)
        Me.p6.Name = "p6"
        Me.p6.Size = New System.Drawing.Size(34, 17)
        Me.p6.TabIndex = 2181
        Me.p6.TabStop = True
        Me.p6.Text = "국어"
        '
        'p3
        '
        Me.p3.AutoSize = True
        Me.p3.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.p3.ForeColor = System.Drawing.Color.White
        Me.p3.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.p3.LinkColor = System.Drawing.Color.White
        Me.p3.Location = New System.Drawing.Point(110, 10)
        Me.p3.Margin = New System.Windows.Forms.Padding(3)
        Me.p3.Name = "p3"
        Me.p3.Size = New System.Drawing.Size(34, 17)
        Me.p3.TabIndex = 2180
        Me.p3.TabStop = True
        Me.p3.Text = "국어"
        '
        'p4
        '
        Me.p4.AutoSize = True
        Me.p4.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.p4.ForeColor = System.Drawing.Color.White
        Me.p4.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.p4.LinkColor = System.Drawing.Color.White
        Me.p4.Location = New System.Drawing.Point(160, 10)
        Me.p4.Margin = New System.Windows.Forms.Padding(3)
        Me.p4.Name = "p4"
        Me.p4.Size = New System.Drawing.Size(34, 17)
        Me.p4.TabIndex = 2179
        Me.p4.TabStop = True
        Me.p4.Text = "국어"
        '
        'p5
        '
        Me.p5.AutoSize = True
        Me.p5.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.p5.ForeColor = System.Drawing.Color.White
        Me.p5.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.p5.LinkColor = System.Drawing.Color.White
        Me.p5.Location = New System.Drawing.Point(210, 10)
        Me.p5.Margin = New System.Windows.Forms.Padding(3)
        Me.p5.Name = "p5"
        Me.p5.Size = New System.Drawing.Size(34, 17)
        Me.p5.TabIndex = 2178
        Me.p5.TabStop = True
        Me.p5.Text = "국어"
        '
        'p2
        '
        Me.p2.AutoSize = True
        Me.p2.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.p2.ForeColor = System.Drawing.Color.White
        Me.p2.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.p2.LinkColor = System.Drawing.Color.White
        Me.p2.Location = New System.Drawing.Point(60, 10)
        Me.p2.Margin = New System.Windows.Forms.Padding(3)
        Me.p2.Name = "p2"
        Me.p2.Size = New System.Drawing.Size(34, 17)
        Me.p2.TabIndex = 2177
        Me.p2.TabStop = True
        Me.p2.Text = "국어"
        '
        'p1
        '
        Me.p1.AutoSize = True
        Me.p1.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.p1.ForeColor = System.Drawing.Color.White
        Me.p1.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.p1.LinkColor = System.Drawing.Color.White
        Me.p1.Location = New System.Drawing.Point(10, 10)
        Me.p1.Margin = New System.Windows.Forms.Padding(3)
        Me.p1.Name = "p1"
        Me.p1.Size = New System.Drawing.Size(34, 17)
        Me.p1.TabIndex = 2175
        Me.p1.TabStop = True
        Me.p1.Text = "국어"
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Transparent
        Me.Panel4.Controls.Add(Me.ComboBox2)
        Me.Panel4.Location = New System.Drawing.Point(845, 37)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(84, 38)
        Me.Panel4.TabIndex = 2195
        '
        'ComboBox2
        '
        Me.ComboBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboBox2.Font = New System.Drawing.Font("맑은 고딕", 12.0!)
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Items.AddRange(New Object() {"1학기", "2학기"})
        Me.ComboBox2.Location = New System.Drawing.Point(2, 4)
        Me.ComboBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(77, 29)
        Me.ComboBox2.TabIndex = 3
        Me.ComboBox2.Text = "1학기"
        '
        'B_17
        '
        Me.B_17.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.B_17.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.B_17.FlatAppearance.BorderSize = 0
        Me.B_17.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(57, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.B_17.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(137, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.B_17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.B_17.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.B_17.ForeColor = System.Drawing.Color.Black
        Me.B_17.Location = New System.Drawing.Point(652, 38)
        Me.B_17.Name = "B_17"
        Me.B_17.Size = New System.Drawing.Size(87, 35)
        Me.B_17.TabIndex = 2176
        Me.B_17.Text = "2019학년도"
        Me.B_17.UseVisualStyleBackColor = False
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.Controls.Add(Me.ComboBox1)
        Me.Panel3.Location = New System.Drawing.Point(757, 37)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(84, 38)
        Me.Panel3.TabIndex = 2193
        '
        'ComboBox1
        '
        Me.ComboBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboBox1.Font = New System.Drawing.Font("맑은 고딕", 12.0!)
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"1학년", "2학년", "3학년", "4학년", "5학년", "6학년"})
        Me.ComboBox1.Location = New System.Drawing.Point(2, 4)
        Me.ComboBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(77, 29)
        Me.ComboBox1.TabIndex = 3
        Me.ComboBox1.Text = "1학년"
        '
        'MYINFO
        '
        Me.MYINFO.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MYINFO.BackColor = System.Drawing.Color.Transparent
        Me.MYINFO.Controls.Add(Me.school)
        Me.MYINFO.Controls.Add(Me.내아이디라벨)
        Me.MYINFO.Location = New System.Drawing.Point(1097, 76)
        Me.MYINFO.Name = "MYINFO"
        Me.MYINFO.Size = New System.Drawing.Size(442, 37)
        Me.MYINFO.TabIndex = 2172
        '
        'school
        '
        Me.school.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.school.BackColor = System.Drawing.Color.Transparent
        Me.school.Cursor = System.Windows.Forms.Cursors.Hand
        Me.school.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.school.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.school.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.school.Location = New System.Drawing.Point(50, 11)
        Me.school.Name = "school"
        Me.school.Size = New System.Drawing.Size(294, 21)
        Me.school.TabIndex = 2126
        Me.school.Text = "[경기] 투게더초등학교"
        Me.school.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '내아이디라벨
        '
        Me.내아이디라벨.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.내아이디라벨.BackColor = System.Drawing.Color.Transparent
        Me.내아이디라벨.Cursor = System.Windows.Forms.Cursors.Hand
        Me.내아이디라벨.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.내아이디라벨.ForeColor = System.Drawing.Color.White
        Me.내아이디라벨.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.내아이디라벨.Location = New System.Drawing.Point(350, 7)
        Me.내아이디라벨.Name = "내아이디라벨"
        Me.내아이디라벨.Size = New System.Drawing.Size(75, 23)
        Me.내아이디라벨.TabIndex = 2156
        Me.내아이디라벨.Text = "3-1"
        Me.내아이디라벨.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'B_16
        '
        Me.B_16.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.B_16.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.B_16.FlatAppearance.BorderSize = 0
        Me.B_16.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(57, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.B_16.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(137, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.B_16.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.B_16.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.B_16.ForeColor = System.Drawing.Color.Black
        Me.B_16.Location = New System.Drawing.Point(559, 38)
        Me.B_16.Name = "B_16"
        Me.B_16.Size = New System.Drawing.Size(87, 35)
        Me.B_16.TabIndex = 2175
        Me.B_16.Text = "2019학년도"
        Me.B_16.UseVisualStyleBackColor = False
        '
        'B_15
        '
        Me.B_15.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.B_15.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.B_15.FlatAppearance.BorderSize = 0
        Me.B_15.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(57, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.B_15.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(137, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.B_15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.B_15.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.B_15.ForeColor = System.Drawing.Color.Black
        Me.B_15.Location = New System.Drawing.Point(466, 38)
        Me.B_15.Name = "B_15"
        Me.B_15.Size = New System.Drawing.Size(87, 35)
        Me.B_15.TabIndex = 2174
        Me.B_15.Text = "2019학년도"
        Me.B_15.UseVisualStyleBackColor = False
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.PictureBox3.BackgroundImage = Resource_Messenger.Sentenceicon_32
        Me.PictureBox3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox3.Location = New System.Drawing.Point(4, 3)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(18, 18)
        Me.PictureBox3.TabIndex = 125
        Me.PictureBox3.TabStop = False
        '
        'B_12
        '
        Me.B_12.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.B_12.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.B_12.FlatAppearance.BorderSize = 0
        Me.B_12.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(57, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.B_12.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(137, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.B_12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.B_12.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.B_12.ForeColor = System.Drawing.Color.Black
        Me.B_12.Location = New System.Drawing.Point(187, 38)
        Me.B_12.Name = "B_12"
        Me.B_12.Size = New System.Drawing.Size(87, 35)
        Me.B_12.TabIndex = 2172
        Me.B_12.Text = "2022학년도"
        Me.B_12.UseVisualStyleBackColor = False
        '
        'Button18
        '
        Me.Button18.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button18.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Button18.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button18.FlatAppearance.BorderSize = 0
        Me.Button18.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(57, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Button18.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        Me.Button18.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button18.Font = New System.Drawing.Font("굴림", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button18.ForeColor = System.Drawing.Color.White
        Me.Button18.Location = New System.Drawing.Point(1428, 1)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(34, 23)
        Me.Button18.TabIndex = 2171
        Me.Button18.Text = "-"
        Me.Button18.UseVisualStyleBackColor = False
        '
        'Button17
        '
        Me.Button17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button17.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Button17.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button17.FlatAppearance.BorderSize = 0
        Me.Button17.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(57, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Button17.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        Me.Button17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button17.Font = New System.Drawing.Font("굴림", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button17.ForeColor = System.Drawing.Color.White
        Me.Button17.Location = New System.Drawing.Point(1464, 1)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(34, 23)
        Me.Button17.TabIndex = 2170
        Me.Button17.Text = "□"
        Me.Button17.UseVisualStyleBackColor = False
        '
        'Button16
        '
        Me.Button16.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button16.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Button16.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button16.FlatAppearance.BorderSize = 0
        Me.Button16.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Button16.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Red
        Me.Button16.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button16.Font = New System.Drawing.Font("굴림", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button16.ForeColor = System.Drawing.Color.White
        Me.Button16.Location = New System.Drawing.Point(1508, 1)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(34, 23)
        Me.Button16.TabIndex = 2169
        Me.Button16.Text = "X"
        Me.Button16.UseVisualStyleBackColor = False
        '
        'B_11
        '
        Me.B_11.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.B_11.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.B_11.FlatAppearance.BorderSize = 0
        Me.B_11.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(57, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.B_11.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(137, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.B_11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.B_11.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.B_11.ForeColor = System.Drawing.Color.White
        Me.B_11.Location = New System.Drawing.Point(12, 38)
        Me.B_11.Name = "B_11"
        Me.B_11.Size = New System.Drawing.Size(169, 35)
        Me.B_11.TabIndex = 2162
        Me.B_11.Text = "2023학년도"
        Me.B_11.UseVisualStyleBackColor = False
        '
        'B_13
        '
        Me.B_13.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.B_13.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.B_13.FlatAppearance.BorderSize = 0
        Me.B_13.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(57, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.B_13.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(137, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.B_13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.B_13.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.B_13.ForeColor = System.Drawing.Color.Black
        Me.B_13.Location = New System.Drawing.Point(280, 38)
        Me.B_13.Name = "B_13"
        Me.B_13.Size = New System.Drawing.Size(87, 35)
        Me.B_13.TabIndex = 2161
        Me.B_13.Text = "2021학년도"
        Me.B_13.UseVisualStyleBackColor = False
        '
        'PictureBox_Title
        '
        Me.PictureBox_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.PictureBox_Title.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox_Title.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox_Title.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox_Title.Name = "PictureBox_Title"
        Me.PictureBox_Title.Size = New System.Drawing.Size(1542, 25)
        Me.PictureBox_Title.TabIndex = 120
        Me.PictureBox_Title.TabStop = False
        '
        'B_14
        '
        Me.B_14.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.B_14.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.B_14.FlatAppearance.BorderSize = 0
        Me.B_14.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(57, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.B_14.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(137, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.B_14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.B_14.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.B_14.ForeColor = System.Drawing.Color.Black
        Me.B_14.Location = New System.Drawing.Point(373, 38)
        Me.B_14.Name = "B_14"
        Me.B_14.Size = New System.Drawing.Size(87, 35)
        Me.B_14.TabIndex = 2118
        Me.B_14.Text = "2020학년도"
        Me.B_14.UseVisualStyleBackColor = False
        '
        'PictureBox_Max
        '
        Me.PictureBox_Max.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox_Max.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.PictureBox_Max.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox_Max.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox_Max.Location = New System.Drawing.Point(1492, 1)
        Me.PictureBox_Max.Name = "PictureBox_Max"
        Me.PictureBox_Max.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox_Max.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox_Max.TabIndex = 122
        Me.PictureBox_Max.TabStop = False
        '
        'PictureBox_Close
        '
        Me.PictureBox_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox_Close.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.PictureBox_Close.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox_Close.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox_Close.Location = New System.Drawing.Point(1519, 1)
        Me.PictureBox_Close.Name = "PictureBox_Close"
        Me.PictureBox_Close.Size = New System.Drawing.Size(21, 20)
        Me.PictureBox_Close.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox_Close.TabIndex = 121
        Me.PictureBox_Close.TabStop = False
        '
        'PictureBox_Min
        '
        Me.PictureBox_Min.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox_Min.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.PictureBox_Min.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox_Min.Location = New System.Drawing.Point(1464, 1)
        Me.PictureBox_Min.Name = "PictureBox_Min"
        Me.PictureBox_Min.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox_Min.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox_Min.TabIndex = 123
        Me.PictureBox_Min.TabStop = False
        '
        'PictureBox_Icon
        '
        Me.PictureBox_Icon.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.PictureBox_Icon.Image = Resource_Messenger.타이틀아이콘
        Me.PictureBox_Icon.Location = New System.Drawing.Point(4, 5)
        Me.PictureBox_Icon.Name = "PictureBox_Icon"
        Me.PictureBox_Icon.Size = New System.Drawing.Size(16, 14)
        Me.PictureBox_Icon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox_Icon.TabIndex = 118
        Me.PictureBox_Icon.TabStop = False
        '
        'Label14
        '
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Black
        Me.Label14.Location = New System.Drawing.Point(129, 271)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(31, 15)
        Me.Label14.TabIndex = 2194
        Me.Label14.Text = "학년"
        Me.Label14.Visible = False
        '
        'my_email
        '
        Me.my_email.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.my_email.AutoSize = True
        Me.my_email.BackColor = System.Drawing.Color.Transparent
        Me.my_email.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.my_email.ForeColor = System.Drawing.Color.Navy
        Me.my_email.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.my_email.Location = New System.Drawing.Point(-4, 94)
        Me.my_email.Name = "my_email"
        Me.my_email.Size = New System.Drawing.Size(164, 20)
        Me.my_email.TabIndex = 2196
        Me.my_email.Text = "help@mail.example"
        Me.my_email.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Navy
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label4.Location = New System.Drawing.Point(98, 94)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(154, 20)
        Me.Label4.TabIndex = 2173
        Me.Label4.Text = "행동특성 및 종합의견"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Navy
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label3.Location = New System.Drawing.Point(53, 63)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(114, 20)
        Me.Label3.TabIndex = 2172
        Me.Label3.Text = "창의적체험활동"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Navy
        Me.Label8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label8.Location = New System.Drawing.Point(168, 174)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(69, 20)
        Me.Label8.TabIndex = 2167
        Me.Label8.Text = "교과학습"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label24
        '
        Me.Label24.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label24.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(167, Byte), Integer), CType(CType(57, Byte), Integer))
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label24.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label24.ForeColor = System.Drawing.Color.White
        Me.Label24.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label24.Location = New System.Drawing.Point(31, 265)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(81, 26)
        Me.Label24.TabIndex = 2174
        Me.Label24.Text = "교과"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label24.Visible = False
        '
        '행동발달
        '
        Me.행동발달.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.행동발달.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.행동발달.Controls.Add(Me.Label6)
        Me.행동발달.Cursor = System.Windows.Forms.Cursors.Default
        Me.행동발달.Dock = System.Windows.Forms.DockStyle.Fill
        Me.행동발달.Font = New System.Drawing.Font("맑은 고딕", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.행동발달.Location = New System.Drawing.Point(0, 638)
        Me.행동발달.Name = "행동발달"
        Me.행동발달.Size = New System.Drawing.Size(1542, 252)
        Me.행동발달.TabIndex = 122
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.Label6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label6.Location = New System.Drawing.Point(101, -289)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(114, 20)
        Me.Label6.TabIndex = 2173
        Me.Label6.Text = "창의적체험활동"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel_OutLine
        '
        Me.Panel_OutLine.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel_OutLine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_OutLine.Controls.Add(Me.교과발달)
        Me.Panel_OutLine.Controls.Add(Me.행동발달)
        Me.Panel_OutLine.Controls.Add(Me.창의적)
        Me.Panel_OutLine.Controls.Add(Me.MAIN)
        Me.Panel_OutLine.Controls.Add(Me.LEFT2)
        Me.Panel_OutLine.Controls.Add(Me.Panel_Ttile)
        Me.Panel_OutLine.Controls.Add(Me.Panel_Lower)
        Me.Panel_OutLine.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_OutLine.Location = New System.Drawing.Point(0, 0)
        Me.Panel_OutLine.Name = "Panel_OutLine"
        Me.Panel_OutLine.Size = New System.Drawing.Size(1544, 915)
        Me.Panel_OutLine.TabIndex = 118
        '
        '교과발달
        '
        Me.교과발달.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.교과발달.BackColor = System.Drawing.Color.White
        Me.교과발달.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.교과발달.Controls.Add(Me.Button3)
        Me.교과발달.Controls.Add(Me.Button1)
        Me.교과발달.Controls.Add(Me.Fp2)
        Me.교과발달.Controls.Add(Me.Label15)
        Me.교과발달.Controls.Add(Me.Panel2)
        Me.교과발달.Controls.Add(Me.Serch)
        Me.교과발달.Controls.Add(Me.Label13)
        Me.교과발달.Controls.Add(Me.Label7)
        Me.교과발달.Cursor = System.Windows.Forms.Cursors.Default
        Me.교과발달.Font = New System.Drawing.Font("맑은 고딕", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.교과발달.Location = New System.Drawing.Point(0, 350)
        Me.교과발달.Name = "교과발달"
        Me.교과발달.Size = New System.Drawing.Size(1542, 541)
        Me.교과발달.TabIndex = 2173
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Button3.BackgroundImage = Resource_Messenger.background_sentence
        Me.Button3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button3.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button3.FlatAppearance.BorderSize = 0
        Me.Button3.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(162, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.Button3.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(167, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Location = New System.Drawing.Point(1370, 12)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(159, 35)
        Me.Button3.TabIndex = 2197
        Me.Button3.Text = "새솔 샘플예문"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button1.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(57, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Button1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(137, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(1203, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(159, 35)
        Me.Button1.TabIndex = 2196
        Me.Button1.Text = "공유예문"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Fp2
        '
        Me.Fp2.AccessibleDescription = "Fp2, Sheet1, Row 0, Column 0, "
        Me.Fp2.AllowUserToTouchZoom = False
        Me.Fp2.AllowUserZoom = False
        Me.Fp2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Fp2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Fp2.ButtonDrawMode = FarPoint.Win.Spread.ButtonDrawModes.CurrentRow
        Me.Fp2.ClipboardOptions = FarPoint.Win.Spread.ClipboardOptions.NoHeaders
        Me.Fp2.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Fp2.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.Fp2.Location = New System.Drawing.Point(12, 509)
        Me.Fp2.Name = "Fp2"
        Me.Fp2.ScrollBarTrackPolicy = FarPoint.Win.Spread.ScrollBarTrackPolicy.Both
        Me.Fp2.SelectionBlockOptions = CType(((FarPoint.Win.Spread.SelectionBlockOptions.Cells Or FarPoint.Win.Spread.SelectionBlockOptions.Columns) _
            Or FarPoint.Win.Spread.SelectionBlockOptions.Rows), FarPoint.Win.Spread.SelectionBlockOptions)
        Me.Fp2.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.Fp2_Sheet1})
        Me.Fp2.Size = New System.Drawing.Size(1520, 482)
        Me.Fp2.TabIndex = 2193
        Me.Fp2.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'Fp2_Sheet1
        '
        Me.Fp2_Sheet1.Reset()
        Me.Fp2_Sheet1.SheetName = "Sheet1"
        Me.Fp2_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.Fp2_Sheet1.ColumnCount = 10
        Me.Fp2_Sheet1.RowCount = 50
        Me.Fp2_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(0, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(0, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(0, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(0, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(1, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(1, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(1, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(1, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(1, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(2, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(2, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(2, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(2, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(2, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(3, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(3, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(3, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(3, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(3, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(4, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(4, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(4, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(4, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(4, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(5, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(5, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(5, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(5, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(5, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(6, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(6, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(6, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(6, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(6, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(7, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(7, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(7, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(7, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(7, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(8, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(8, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(8, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(8, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(8, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(9, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(9, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(9, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(9, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(9, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(10, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(10, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(10, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(10, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(10, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(11, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(11, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(11, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(11, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(11, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(12, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(12, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(12, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(12, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(12, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(13, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(13, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(13, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(13, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(13, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(14, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(14, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(14, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(14, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(14, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(15, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(15, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(15, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(15, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(15, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(16, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(16, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(16, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(16, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(16, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(17, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(17, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(17, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(17, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(17, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(18, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(18, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(18, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(18, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(18, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(19, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(19, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(19, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(19, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(19, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(20, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(20, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(20, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(20, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(20, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(21, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(21, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(21, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(21, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(21, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(22, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(22, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(22, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(22, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(22, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(23, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(23, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(23, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(23, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(23, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(24, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(24, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(24, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(24, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(24, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(25, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(25, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(25, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(25, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(25, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(26, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(26, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(26, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(26, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(26, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(27, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(27, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(27, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(27, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(27, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(28, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(28, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(28, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(28, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(28, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(29, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(29, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(29, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(29, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(29, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(30, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(30, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(30, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(30, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(30, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(31, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(31, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(31, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(31, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(31, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(32, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(32, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(32, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(32, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(32, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(33, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(33, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(33, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(33, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(33, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(34, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(34, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(34, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(34, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(34, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(35, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(35, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(35, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(35, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(35, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(36, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(36, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(36, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(36, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(36, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(37, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(37, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(37, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(37, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(37, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(38, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(38, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(38, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(38, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(38, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(39, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(39, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(39, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(39, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(39, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(40, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(40, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(40, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(40, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(40, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(41, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(41, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(41, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(41, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(41, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(42, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(42, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(42, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(42, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(42, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(43, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(43, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(43, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(43, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(43, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(44, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(44, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(44, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(44, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(44, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(45, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(45, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(45, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(45, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(45, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(46, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(46, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(46, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(46, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(46, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(47, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(47, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(47, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(47, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(47, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(48, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(48, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(48, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(48, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(48, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(49, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(49, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Cells.Get(49, 3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(49, 4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Fp2_Sheet1.Cells.Get(49, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.ColumnFooter.Columns.Default.Resizable = False
        Me.Fp2_Sheet1.ColumnFooter.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Fp2_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Fp2_Sheet1.ColumnFooter.DefaultStyle.Parent = "ColumnHeaderDefaultEnhanced"
        Me.Fp2_Sheet1.ColumnFooter.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Fp2_Sheet1.ColumnFooterSheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Fp2_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Fp2_Sheet1.ColumnFooterSheetCornerStyle.Parent = "CornerFooterDefaultEnhanced"
        Me.Fp2_Sheet1.ColumnFooterSheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Fp2_Sheet1.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 0).BackColor = System.Drawing.Color.LightGray
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 0).Border = ComplexBorder1
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 0).NoteStyle = FarPoint.Win.Spread.NoteStyle.StickyNote
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "순"
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 1).BackColor = System.Drawing.Color.LightGray
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 1).Border = ComplexBorder2
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "영역"
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 2).BackColor = System.Drawing.Color.LightGray
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 2).Border = ComplexBorder3
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 2).Value = "단원명"
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 3).BackColor = System.Drawing.Color.LightGray
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 3).Border = ComplexBorder4
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 3).Value = "예문(상)"
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 4).BackColor = System.Drawing.Color.LightGray
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 4).Border = CompoundBorder1
        InitializeComponentPart2()
        InitializeComponentPart3()
    End Sub

End Class
