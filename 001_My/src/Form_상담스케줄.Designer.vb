<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_상담스케줄
    Inherits System.Windows.Forms.Form

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim FlatFocusIndicatorRenderer1 As FarPoint.Win.Spread.FlatFocusIndicatorRenderer = New FarPoint.Win.Spread.FlatFocusIndicatorRenderer()
        Dim FlatScrollBarRenderer1 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Dim FlatScrollBarRenderer2 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Dim FlatScrollBarRenderer3 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Dim FlatScrollBarRenderer5 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_상담스케줄))
        Dim FlatScrollBarRenderer4 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Dim FlatScrollBarRenderer6 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType2 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType3 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType4 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType5 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType6 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType7 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType8 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType9 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType10 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType11 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType12 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType13 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType14 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType15 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType16 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType17 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType18 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType19 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType20 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType21 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim FlatScrollBarRenderer7 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Dim FlatScrollBarRenderer8 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Me.Panel_Out = New System.Windows.Forms.Panel()
        Me.Panel_02 = New System.Windows.Forms.Panel()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button_B05 = New System.Windows.Forms.Button()
        Me.Button_B04 = New System.Windows.Forms.Button()
        Me.Button_B03 = New System.Windows.Forms.Button()
        Me.Label_B01 = New System.Windows.Forms.Label()
        Me.Button_B01 = New System.Windows.Forms.Button()
        Me.Button_B02 = New System.Windows.Forms.Button()
        Me.Fp_B01 = New FarPoint.Win.Spread.FpSpread()
        Me.Popup_B01 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Menu_B01 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sheet_B01 = New FarPoint.Win.Spread.SheetView()
        Me.Panel_01 = New System.Windows.Forms.Panel()
        Me.Html1 = New MSDN.Html.Editor.HtmlEditorControl()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Time_A031 = New System.Windows.Forms.DateTimePicker()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Combo_A011 = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.주말 = New System.Windows.Forms.CheckBox()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Time_A03 = New System.Windows.Forms.DateTimePicker()
        Me.xKEY = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.신청타이틀 = New System.Windows.Forms.ComboBox()
        Me.Check_A01 = New System.Windows.Forms.CheckBox()
        Me.Button_A01 = New System.Windows.Forms.Button()
        Me.Time_A02 = New System.Windows.Forms.DateTimePicker()
        Me.Label_A06 = New System.Windows.Forms.Label()
        Me.Time_A01 = New System.Windows.Forms.DateTimePicker()
        Me.Label_A05 = New System.Windows.Forms.Label()
        Me.Label_A04 = New System.Windows.Forms.Label()
        Me.Combo_A01 = New System.Windows.Forms.ComboBox()
        Me.Label_A03 = New System.Windows.Forms.Label()
        Me.Date_A02 = New System.Windows.Forms.DateTimePicker()
        Me.Label_A02 = New System.Windows.Forms.Label()
        Me.Date_A01 = New System.Windows.Forms.DateTimePicker()
        Me.Label_A01 = New System.Windows.Forms.Label()
        Me.Button_A02 = New System.Windows.Forms.Button()
        Me.Button_A03 = New System.Windows.Forms.Button()
        Me.Fp_A01 = New FarPoint.Win.Spread.FpSpread()
        Me.Sheet_A01 = New FarPoint.Win.Spread.SheetView()
        Me.Panel_03 = New System.Windows.Forms.Panel()
        Me.WebE = New Microsoft.Web.WebView2.WinForms.WebView2()
        Me.Web = New System.Windows.Forms.WebBrowser()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Label_C01 = New System.Windows.Forms.Label()
        Me.Button_C01 = New System.Windows.Forms.Button()
        Me.Fp_C01 = New FarPoint.Win.Spread.FpSpread()
        Me.Sheet_C01 = New FarPoint.Win.Spread.SheetView()
        Me.Panel_04 = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.FpSpread1 = New FarPoint.Win.Spread.FpSpread()
        Me.SheetView1 = New FarPoint.Win.Spread.SheetView()
        Me.Panel_Low = New System.Windows.Forms.Panel()
        Me.Panel_Title = New System.Windows.Forms.Panel()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button_04 = New System.Windows.Forms.Button()
        Me.hs = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SEL20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.SEL10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Button_02 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button_03 = New System.Windows.Forms.Button()
        Me.Button_01 = New System.Windows.Forms.Button()
        Me.Picture_Close = New System.Windows.Forms.PictureBox()
        Me.Picture_Min = New System.Windows.Forms.PictureBox()
        Me.Label_Title = New System.Windows.Forms.Label()
        Me.Label_Info = New System.Windows.Forms.Label()
        Me.신청정보삭제ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel_Out.SuspendLayout()
        Me.Panel_02.SuspendLayout()
        CType(Me.Fp_B01, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Popup_B01.SuspendLayout()
        CType(Me.Sheet_B01, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_01.SuspendLayout()
        CType(Me.Fp_A01, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet_A01, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_03.SuspendLayout()
        CType(Me.WebE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Fp_C01, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet_C01, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_04.SuspendLayout()
        CType(Me.FpSpread1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SheetView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Title.SuspendLayout()
        Me.hs.SuspendLayout()
        CType(Me.Picture_Close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture_Min, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel_Out
        '
        Me.Panel_Out.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_Out.BackColor = System.Drawing.Color.White
        Me.Panel_Out.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_Out.Controls.Add(Me.Panel_02)
        Me.Panel_Out.Controls.Add(Me.Panel_01)
        Me.Panel_Out.Controls.Add(Me.Panel_03)
        Me.Panel_Out.Controls.Add(Me.Panel_04)
        Me.Panel_Out.Controls.Add(Me.Panel_Low)
        Me.Panel_Out.Controls.Add(Me.Panel_Title)
        Me.Panel_Out.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Out.Name = "Panel_Out"
        Me.Panel_Out.Size = New System.Drawing.Size(1090, 812)
        Me.Panel_Out.TabIndex = 103
        '
        'Panel_02
        '
        Me.Panel_02.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_02.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Panel_02.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Panel_02.Controls.Add(Me.Button13)
        Me.Panel_02.Controls.Add(Me.Button9)
        Me.Panel_02.Controls.Add(Me.Label10)
        Me.Panel_02.Controls.Add(Me.Label9)
        Me.Panel_02.Controls.Add(Me.Label8)
        Me.Panel_02.Controls.Add(Me.Label7)
        Me.Panel_02.Controls.Add(Me.Button8)
        Me.Panel_02.Controls.Add(Me.Button_B05)
        Me.Panel_02.Controls.Add(Me.Button_B04)
        Me.Panel_02.Controls.Add(Me.Button_B03)
        Me.Panel_02.Controls.Add(Me.Label_B01)
        Me.Panel_02.Controls.Add(Me.Button_B01)
        Me.Panel_02.Controls.Add(Me.Button_B02)
        Me.Panel_02.Controls.Add(Me.Fp_B01)
        Me.Panel_02.Location = New System.Drawing.Point(0, 76)
        Me.Panel_02.Name = "Panel_02"
        Me.Panel_02.Size = New System.Drawing.Size(1088, 709)
        Me.Panel_02.TabIndex = 107
        '
        'Button13
        '
        Me.Button13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button13.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button13.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button13.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button13.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button13.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button13.FlatAppearance.BorderSize = 0
        Me.Button13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button13.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button13.ForeColor = System.Drawing.Color.Black
        Me.Button13.Location = New System.Drawing.Point(447, 61)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(159, 30)
        Me.Button13.TabIndex = 2068
        Me.Button13.Text = "자동선택 (추첨기능)"
        Me.Button13.UseVisualStyleBackColor = False
        '
        'Button9
        '
        Me.Button9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button9.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button9.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button9.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button9.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button9.FlatAppearance.BorderSize = 0
        Me.Button9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button9.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button9.ForeColor = System.Drawing.Color.Black
        Me.Button9.Location = New System.Drawing.Point(968, 62)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(107, 30)
        Me.Button9.TabIndex = 2067
        Me.Button9.Text = "확정 현황조회"
        Me.Button9.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label10.Location = New System.Drawing.Point(19, 19)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(138, 21)
        Me.Label10.TabIndex = 2066
        Me.Label10.Text = "제목 : 상담스케줄"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label9.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label9.Location = New System.Drawing.Point(1022, 26)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(91, 17)
        Me.Label9.TabIndex = 2065
        Me.Label9.Text = "배정현황 조회"
        Me.Label9.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label8.Location = New System.Drawing.Point(589, 34)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 17)
        Me.Label8.TabIndex = 2064
        Me.Label8.Text = "0 / 0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label7.Location = New System.Drawing.Point(451, 34)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(122, 17)
        Me.Label7.TabIndex = 2063
        Me.Label7.Text = "배정인원/ 참여인원"
        '
        'Button8
        '
        Me.Button8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button8.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button8.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button8.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button8.FlatAppearance.BorderSize = 0
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button8.ForeColor = System.Drawing.Color.Black
        Me.Button8.Location = New System.Drawing.Point(732, 61)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(117, 30)
        Me.Button8.TabIndex = 2062
        Me.Button8.Text = "X 모두 선택안함"
        Me.Button8.UseVisualStyleBackColor = False
        '
        'Button_B05
        '
        Me.Button_B05.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_B05.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button_B05.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_B05.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_B05.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_B05.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button_B05.FlatAppearance.BorderSize = 0
        Me.Button_B05.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_B05.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_B05.ForeColor = System.Drawing.Color.Black
        Me.Button_B05.Location = New System.Drawing.Point(978, 22)
        Me.Button_B05.Name = "Button_B05"
        Me.Button_B05.Size = New System.Drawing.Size(68, 27)
        Me.Button_B05.TabIndex = 2061
        Me.Button_B05.Text = "조회검증"
        Me.Button_B05.UseVisualStyleBackColor = False
        Me.Button_B05.Visible = False
        '
        'Button_B04
        '
        Me.Button_B04.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_B04.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button_B04.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_B04.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_B04.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_B04.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button_B04.FlatAppearance.BorderSize = 0
        Me.Button_B04.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_B04.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_B04.ForeColor = System.Drawing.Color.Black
        Me.Button_B04.Location = New System.Drawing.Point(413, 61)
        Me.Button_B04.Name = "Button_B04"
        Me.Button_B04.Size = New System.Drawing.Size(159, 30)
        Me.Button_B04.TabIndex = 2060
        Me.Button_B04.Text = "선착순확정"
        Me.Button_B04.UseVisualStyleBackColor = False
        Me.Button_B04.Visible = False
        '
        'Button_B03
        '
        Me.Button_B03.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_B03.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button_B03.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_B03.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_B03.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_B03.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button_B03.FlatAppearance.BorderSize = 0
        Me.Button_B03.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_B03.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_B03.ForeColor = System.Drawing.Color.Black
        Me.Button_B03.Location = New System.Drawing.Point(611, 61)
        Me.Button_B03.Name = "Button_B03"
        Me.Button_B03.Size = New System.Drawing.Size(115, 30)
        Me.Button_B03.TabIndex = 2058
        Me.Button_B03.Text = "수동선택 / 해제"
        Me.Button_B03.UseVisualStyleBackColor = False
        '
        'Label_B01
        '
        Me.Label_B01.AutoSize = True
        Me.Label_B01.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_B01.Location = New System.Drawing.Point(87, 68)
        Me.Label_B01.Name = "Label_B01"
        Me.Label_B01.Size = New System.Drawing.Size(151, 17)
        Me.Label_B01.TabIndex = 2057
        Me.Label_B01.Text = "신청결과 (희망순위조정)"
        '
        'Button_B01
        '
        Me.Button_B01.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button_B01.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_B01.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_B01.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_B01.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button_B01.FlatAppearance.BorderSize = 0
        Me.Button_B01.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_B01.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_B01.ForeColor = System.Drawing.Color.Black
        Me.Button_B01.Location = New System.Drawing.Point(10, 62)
        Me.Button_B01.Name = "Button_B01"
        Me.Button_B01.Size = New System.Drawing.Size(68, 30)
        Me.Button_B01.TabIndex = 2055
        Me.Button_B01.Text = "조회"
        Me.Button_B01.UseVisualStyleBackColor = False
        '
        'Button_B02
        '
        Me.Button_B02.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_B02.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button_B02.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_B02.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_B02.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_B02.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button_B02.FlatAppearance.BorderSize = 0
        Me.Button_B02.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_B02.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_B02.ForeColor = System.Drawing.Color.Black
        Me.Button_B02.Location = New System.Drawing.Point(855, 61)
        Me.Button_B02.Name = "Button_B02"
        Me.Button_B02.Size = New System.Drawing.Size(107, 30)
        Me.Button_B02.TabIndex = 2054
        Me.Button_B02.Text = "확정(저장)"
        Me.Button_B02.UseVisualStyleBackColor = False
        '
        'Fp_B01
        '
        Me.Fp_B01.AccessibleDescription = "Fp_A01, Sheet1, Row 0, Column 0, "
        Me.Fp_B01.AllowDrop = True
        Me.Fp_B01.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Fp_B01.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Fp_B01.ContextMenuStrip = Me.Popup_B01
        Me.Fp_B01.EditModeReplace = True
        Me.Fp_B01.FocusRenderer = FlatFocusIndicatorRenderer1
        Me.Fp_B01.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.Fp_B01.HorizontalScrollBar.Name = ""
        FlatScrollBarRenderer1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Fp_B01.HorizontalScrollBar.Renderer = FlatScrollBarRenderer1
        Me.Fp_B01.HorizontalScrollBar.TabIndex = 498
        Me.Fp_B01.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.Fp_B01.Location = New System.Drawing.Point(10, 102)
        Me.Fp_B01.Name = "Fp_B01"
        Me.Fp_B01.PaintSelectionHeader = False
        Me.Fp_B01.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.Sheet_B01})
        Me.Fp_B01.Size = New System.Drawing.Size(1068, 598)
        Me.Fp_B01.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Office2013
        Me.Fp_B01.TabIndex = 2056
        Me.Fp_B01.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.Fp_B01.VerticalScrollBar.Name = ""
        FlatScrollBarRenderer2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Fp_B01.VerticalScrollBar.Renderer = FlatScrollBarRenderer2
        Me.Fp_B01.VerticalScrollBar.TabIndex = 499
        Me.Fp_B01.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'Popup_B01
        '
        Me.Popup_B01.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Popup_B01.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.Popup_B01.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_B01, Me.신청정보삭제ToolStripMenuItem})
        Me.Popup_B01.Name = "Popup_B01"
        Me.Popup_B01.Size = New System.Drawing.Size(181, 70)
        '
        'Menu_B01
        '
        Me.Menu_B01.Name = "Menu_B01"
        Me.Menu_B01.Size = New System.Drawing.Size(180, 22)
        Me.Menu_B01.Text = "수동선택 / 해제(&C)"
        '
        'Sheet_B01
        '
        Me.Sheet_B01.Reset()
        Me.Sheet_B01.SheetName = "Sheet1"
        ' Formulas and custom names must be loaded with R1C1 reference style
        Me.Sheet_B01.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.Sheet_B01.ColumnCount = 0
        Me.Sheet_B01.RowCount = 0
        Me.Sheet_B01.ActiveColumnIndex = -1
        Me.Sheet_B01.ActiveRowIndex = -1
        Me.Sheet_B01.ColumnFooter.Columns.Default.Resizable = False
        Me.Sheet_B01.ColumnFooter.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_B01.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_B01.ColumnFooter.DefaultStyle.Parent = "ColumnFooterFlat"
        Me.Sheet_B01.ColumnFooter.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_B01.ColumnFooterSheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_B01.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_B01.ColumnFooterSheetCornerStyle.Parent = "CornerFooterFlat"
        Me.Sheet_B01.ColumnFooterSheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_B01.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.Sheet_B01.ColumnHeader.Columns.Default.Resizable = False
        Me.Sheet_B01.ColumnHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_B01.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_B01.ColumnHeader.DefaultStyle.Parent = "ColumnHeaderFlat"
        Me.Sheet_B01.ColumnHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_B01.ColumnHeader.Rows.Get(0).Height = 36.0!
        Me.Sheet_B01.Columns.Default.Resizable = False
        Me.Sheet_B01.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_B01.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_B01.DefaultStyle.Parent = "DataAreaDefault"
        Me.Sheet_B01.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_B01.FilterBar.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_B01.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_B01.FilterBar.DefaultStyle.Parent = "FilterBarFlat"
        Me.Sheet_B01.FilterBar.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_B01.FilterBarHeaderStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_B01.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_B01.FilterBarHeaderStyle.Parent = "FilterBarHeaderFlat"
        Me.Sheet_B01.FilterBarHeaderStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_B01.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(201, Byte), Integer)))
        Me.Sheet_B01.RowHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.Sheet_B01.RowHeader.Columns.Default.Resizable = False
        Me.Sheet_B01.RowHeader.Columns.Get(0).Width = 180.0!
        Me.Sheet_B01.RowHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_B01.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_B01.RowHeader.DefaultStyle.Parent = "RowHeaderFlat"
        Me.Sheet_B01.RowHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_B01.RowHeader.Rows.Default.Resizable = False
        Me.Sheet_B01.RowHeader.Visible = False
        Me.Sheet_B01.Rows.Default.Height = 26.0!
        Me.Sheet_B01.Rows.Default.Resizable = False
        Me.Sheet_B01.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.Single
        Me.Sheet_B01.SheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_B01.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_B01.SheetCornerStyle.Parent = "CornerHeaderFlat"
        Me.Sheet_B01.SheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_B01.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'Panel_01
        '
        Me.Panel_01.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_01.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Panel_01.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Panel_01.Controls.Add(Me.Html1)
        Me.Panel_01.Controls.Add(Me.CheckBox5)
        Me.Panel_01.Controls.Add(Me.CheckBox4)
        Me.Panel_01.Controls.Add(Me.CheckBox3)
        Me.Panel_01.Controls.Add(Me.Label16)
        Me.Panel_01.Controls.Add(Me.Time_A031)
        Me.Panel_01.Controls.Add(Me.Label17)
        Me.Panel_01.Controls.Add(Me.Combo_A011)
        Me.Panel_01.Controls.Add(Me.Label18)
        Me.Panel_01.Controls.Add(Me.주말)
        Me.Panel_01.Controls.Add(Me.RichTextBox1)
        Me.Panel_01.Controls.Add(Me.Label14)
        Me.Panel_01.Controls.Add(Me.Time_A03)
        Me.Panel_01.Controls.Add(Me.xKEY)
        Me.Panel_01.Controls.Add(Me.Label13)
        Me.Panel_01.Controls.Add(Me.Label6)
        Me.Panel_01.Controls.Add(Me.Label3)
        Me.Panel_01.Controls.Add(Me.Button3)
        Me.Panel_01.Controls.Add(Me.Button7)
        Me.Panel_01.Controls.Add(Me.Button6)
        Me.Panel_01.Controls.Add(Me.Label5)
        Me.Panel_01.Controls.Add(Me.CheckBox2)
        Me.Panel_01.Controls.Add(Me.CheckBox1)
        Me.Panel_01.Controls.Add(Me.Label1)
        Me.Panel_01.Controls.Add(Me.ComboBox2)
        Me.Panel_01.Controls.Add(Me.Label2)
        Me.Panel_01.Controls.Add(Me.Button5)
        Me.Panel_01.Controls.Add(Me.Button4)
        Me.Panel_01.Controls.Add(Me.Label4)
        Me.Panel_01.Controls.Add(Me.신청타이틀)
        Me.Panel_01.Controls.Add(Me.Check_A01)
        Me.Panel_01.Controls.Add(Me.Button_A01)
        Me.Panel_01.Controls.Add(Me.Time_A02)
        Me.Panel_01.Controls.Add(Me.Label_A06)
        Me.Panel_01.Controls.Add(Me.Time_A01)
        Me.Panel_01.Controls.Add(Me.Label_A05)
        Me.Panel_01.Controls.Add(Me.Label_A04)
        Me.Panel_01.Controls.Add(Me.Combo_A01)
        Me.Panel_01.Controls.Add(Me.Label_A03)
        Me.Panel_01.Controls.Add(Me.Date_A02)
        Me.Panel_01.Controls.Add(Me.Label_A02)
        Me.Panel_01.Controls.Add(Me.Date_A01)
        Me.Panel_01.Controls.Add(Me.Label_A01)
        Me.Panel_01.Controls.Add(Me.Button_A02)
        Me.Panel_01.Controls.Add(Me.Button_A03)
        Me.Panel_01.Controls.Add(Me.Fp_A01)
        Me.Panel_01.ForeColor = System.Drawing.Color.DimGray
        Me.Panel_01.Location = New System.Drawing.Point(0, 76)
        Me.Panel_01.Name = "Panel_01"
        Me.Panel_01.Size = New System.Drawing.Size(1088, 709)
        Me.Panel_01.TabIndex = 98
        '
        'Html1
        '
        Me.Html1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Html1.InnerText = Nothing
        Me.Html1.Location = New System.Drawing.Point(917, 151)
        Me.Html1.Name = "Html1"
        Me.Html1.Size = New System.Drawing.Size(158, 193)
        Me.Html1.TabIndex = 2147
        Me.Html1.Visible = False
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Checked = True
        Me.CheckBox5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox5.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.CheckBox5.ForeColor = System.Drawing.Color.Black
        Me.CheckBox5.Location = New System.Drawing.Point(460, 139)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(61, 25)
        Me.CheckBox5.TabIndex = 2146
        Me.CheckBox5.Text = "기타"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Checked = True
        Me.CheckBox4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox4.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.CheckBox4.ForeColor = System.Drawing.Color.Black
        Me.CheckBox4.Location = New System.Drawing.Point(388, 139)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(61, 25)
        Me.CheckBox4.TabIndex = 2145
        Me.CheckBox4.Text = "방문"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Checked = True
        Me.CheckBox3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox3.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.CheckBox3.ForeColor = System.Drawing.Color.Black
        Me.CheckBox3.Location = New System.Drawing.Point(317, 139)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(61, 25)
        Me.CheckBox3.TabIndex = 2144
        Me.CheckBox3.Text = "전화"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Black
        Me.Label16.Location = New System.Drawing.Point(342, 243)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(22, 21)
        Me.Label16.TabIndex = 2143
        Me.Label16.Text = "~"
        '
        'Time_A031
        '
        Me.Time_A031.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Time_A031.CalendarFont = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Time_A031.CalendarForeColor = System.Drawing.Color.DarkOliveGreen
        Me.Time_A031.CalendarMonthBackground = System.Drawing.Color.Transparent
        Me.Time_A031.CalendarTitleForeColor = System.Drawing.Color.DarkCyan
        Me.Time_A031.CustomFormat = "MM월 dd일 HH시"
        Me.Time_A031.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Time_A031.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Time_A031.Location = New System.Drawing.Point(198, 237)
        Me.Time_A031.Name = "Time_A031"
        Me.Time_A031.Size = New System.Drawing.Size(168, 29)
        Me.Time_A031.TabIndex = 2142
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Black
        Me.Label17.Location = New System.Drawing.Point(278, 175)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(32, 21)
        Me.Label17.TabIndex = 2141
        Me.Label17.Text = "분 "
        '
        'Combo_A011
        '
        Me.Combo_A011.BackColor = System.Drawing.Color.White
        Me.Combo_A011.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Combo_A011.ForeColor = System.Drawing.Color.Black
        Me.Combo_A011.FormattingEnabled = True
        Me.Combo_A011.Items.AddRange(New Object() {"5", "10", "15", "20", "25", "30"})
        Me.Combo_A011.Location = New System.Drawing.Point(166, 171)
        Me.Combo_A011.Name = "Combo_A011"
        Me.Combo_A011.Size = New System.Drawing.Size(107, 29)
        Me.Combo_A011.TabIndex = 2140
        Me.Combo_A011.Text = "10"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Black
        Me.Label18.Location = New System.Drawing.Point(89, 179)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(65, 17)
        Me.Label18.TabIndex = 2139
        Me.Label18.Text = "쉬는 시간"
        '
        '주말
        '
        Me.주말.AutoSize = True
        Me.주말.Checked = True
        Me.주말.CheckState = System.Windows.Forms.CheckState.Checked
        Me.주말.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.주말.ForeColor = System.Drawing.Color.DimGray
        Me.주말.Location = New System.Drawing.Point(548, 62)
        Me.주말.Name = "주말"
        Me.주말.Size = New System.Drawing.Size(113, 19)
        Me.주말.TabIndex = 2138
        Me.주말.Text = "주말(토,일) 제외"
        Me.주말.UseVisualStyleBackColor = True
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Location = New System.Drawing.Point(924, 48)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(100, 96)
        Me.RichTextBox1.TabIndex = 2137
        Me.RichTextBox1.Text = ""
        Me.RichTextBox1.Visible = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Black
        Me.Label14.Location = New System.Drawing.Point(7, 247)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(149, 17)
        Me.Label14.TabIndex = 2136
        Me.Label14.Text = "회신 시작일시/종료일시"
        '
        'Time_A03
        '
        Me.Time_A03.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Time_A03.CalendarFont = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Time_A03.CalendarForeColor = System.Drawing.Color.DarkOliveGreen
        Me.Time_A03.CalendarMonthBackground = System.Drawing.Color.Transparent
        Me.Time_A03.CalendarTitleForeColor = System.Drawing.Color.DarkCyan
        Me.Time_A03.CustomFormat = "MM월 dd일 HH시"
        Me.Time_A03.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Time_A03.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Time_A03.Location = New System.Drawing.Point(400, 237)
        Me.Time_A03.Name = "Time_A03"
        Me.Time_A03.Size = New System.Drawing.Size(170, 29)
        Me.Time_A03.TabIndex = 2135
        '
        'xKEY
        '
        Me.xKEY.BackColor = System.Drawing.Color.White
        Me.xKEY.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.xKEY.ForeColor = System.Drawing.Color.Black
        Me.xKEY.FormattingEnabled = True
        Me.xKEY.Items.AddRange(New Object() {"10", "15", "20", "25", "30"})
        Me.xKEY.Location = New System.Drawing.Point(924, 17)
        Me.xKEY.Name = "xKEY"
        Me.xKEY.Size = New System.Drawing.Size(167, 25)
        Me.xKEY.TabIndex = 2134
        Me.xKEY.Visible = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.DimGray
        Me.Label13.Location = New System.Drawing.Point(520, 144)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(292, 15)
        Me.Label13.TabIndex = 2133
        Me.Label13.Text = "* 상담방법은 체크된 항목만 학부모가 선택할 수 있음"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(63, 325)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(91, 17)
        Me.Label6.TabIndex = 2132
        Me.Label6.Text = "상담제한 시간"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label3.Location = New System.Drawing.Point(379, 281)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(13, 15)
        Me.Label3.TabIndex = 2131
        Me.Label3.Text = ".."
        Me.Label3.Visible = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button3.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button3.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button3.FlatAppearance.BorderSize = 0
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.Black
        Me.Button3.Location = New System.Drawing.Point(558, 17)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(103, 25)
        Me.Button3.TabIndex = 2130
        Me.Button3.Text = "새 스케줄"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button7.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button7.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button7.FlatAppearance.BorderSize = 0
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button7.ForeColor = System.Drawing.Color.Black
        Me.Button7.Location = New System.Drawing.Point(1133, 57)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(103, 25)
        Me.Button7.TabIndex = 2129
        Me.Button7.Text = "제목조회"
        Me.Button7.UseVisualStyleBackColor = False
        Me.Button7.Visible = False
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button6.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button6.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button6.FlatAppearance.BorderSize = 0
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button6.ForeColor = System.Drawing.Color.Black
        Me.Button6.Location = New System.Drawing.Point(1133, 19)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(103, 25)
        Me.Button6.TabIndex = 2128
        Me.Button6.Text = "조회"
        Me.Button6.UseVisualStyleBackColor = False
        Me.Button6.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label5.Location = New System.Drawing.Point(399, 212)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(522, 15)
        Me.Label5.TabIndex = 2127
        Me.Label5.Text = "(희망하는 날짜와 시간대에 순서대로 1,2,3 순위를 표시하고 시간이 중복될 때 추첨 또는 조정함)"
        Me.Label5.Visible = False
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.CheckBox2.ForeColor = System.Drawing.Color.Black
        Me.CheckBox2.Location = New System.Drawing.Point(257, 206)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(137, 25)
        Me.CheckBox2.TabIndex = 2126
        Me.CheckBox2.Text = "희망순위(추첨)"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.CheckBox1.ForeColor = System.Drawing.Color.Black
        Me.CheckBox1.Location = New System.Drawing.Point(167, 206)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(77, 25)
        Me.CheckBox1.TabIndex = 2125
        Me.CheckBox1.Text = "선착순"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label1.Location = New System.Drawing.Point(422, 106)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 15)
        Me.Label1.TabIndex = 2124
        Me.Label1.Text = "* 당일 상담 가능시간 (선생님입장에서)"
        '
        'ComboBox2
        '
        Me.ComboBox2.BackColor = System.Drawing.Color.White
        Me.ComboBox2.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.ComboBox2.ForeColor = System.Drawing.Color.Black
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Items.AddRange(New Object() {"1희망만 받음", "2희망까지 ", "3희망까지"})
        Me.ComboBox2.Location = New System.Drawing.Point(1133, 90)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(98, 25)
        Me.ComboBox2.TabIndex = 2063
        Me.ComboBox2.Text = "3희망까지"
        Me.ComboBox2.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(25, 209)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(130, 17)
        Me.Label2.TabIndex = 2062
        Me.Label2.Text = "학부모회신 신청방법"
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button5.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button5.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button5.FlatAppearance.BorderSize = 0
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button5.ForeColor = System.Drawing.Color.Black
        Me.Button5.Location = New System.Drawing.Point(674, 17)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(103, 25)
        Me.Button5.TabIndex = 2061
        Me.Button5.Text = "스케줄 삭제"
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button4.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button4.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button4.FlatAppearance.BorderSize = 0
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button4.ForeColor = System.Drawing.Color.Black
        Me.Button4.Location = New System.Drawing.Point(1133, 198)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(103, 27)
        Me.Button4.TabIndex = 2060
        Me.Button4.Text = "계획 저장"
        Me.Button4.UseVisualStyleBackColor = False
        Me.Button4.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(89, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(69, 17)
        Me.Label4.TabIndex = 2059
        Me.Label4.Text = "제       목"
        '
        '신청타이틀
        '
        Me.신청타이틀.BackColor = System.Drawing.Color.White
        Me.신청타이틀.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.신청타이틀.ForeColor = System.Drawing.Color.Black
        Me.신청타이틀.FormattingEnabled = True
        Me.신청타이틀.Items.AddRange(New Object() {"10", "15", "20", "25", "30"})
        Me.신청타이틀.Location = New System.Drawing.Point(166, 14)
        Me.신청타이틀.Name = "신청타이틀"
        Me.신청타이틀.Size = New System.Drawing.Size(374, 29)
        Me.신청타이틀.TabIndex = 2058
        '
        'Check_A01
        '
        Me.Check_A01.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Check_A01.AutoSize = True
        Me.Check_A01.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Check_A01.ForeColor = System.Drawing.Color.Black
        Me.Check_A01.Location = New System.Drawing.Point(197, 323)
        Me.Check_A01.Name = "Check_A01"
        Me.Check_A01.Size = New System.Drawing.Size(431, 21)
        Me.Check_A01.TabIndex = 2053
        Me.Check_A01.Text = "체크후 상담제한시간 (선생님 입장에서)을 마우스로 클릭 선택하세요"
        Me.Check_A01.UseVisualStyleBackColor = True
        '
        'Button_A01
        '
        Me.Button_A01.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button_A01.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_A01.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_A01.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_A01.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button_A01.FlatAppearance.BorderSize = 0
        Me.Button_A01.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_A01.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_A01.ForeColor = System.Drawing.Color.Black
        Me.Button_A01.Location = New System.Drawing.Point(166, 281)
        Me.Button_A01.Name = "Button_A01"
        Me.Button_A01.Size = New System.Drawing.Size(207, 27)
        Me.Button_A01.TabIndex = 2052
        Me.Button_A01.Text = "상담계획 적용(저장) 하기"
        Me.Button_A01.UseVisualStyleBackColor = False
        '
        'Time_A02
        '
        Me.Time_A02.CalendarForeColor = System.Drawing.Color.Black
        Me.Time_A02.CalendarMonthBackground = System.Drawing.Color.White
        Me.Time_A02.CustomFormat = "H시 mm분"
        Me.Time_A02.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Time_A02.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Time_A02.Location = New System.Drawing.Point(307, 95)
        Me.Time_A02.Name = "Time_A02"
        Me.Time_A02.RightToLeftLayout = True
        Me.Time_A02.ShowUpDown = True
        Me.Time_A02.Size = New System.Drawing.Size(108, 29)
        Me.Time_A02.TabIndex = 2051
        Me.Time_A02.Value = New Date(2020, 7, 4, 17, 0, 0, 0)
        '
        'Label_A06
        '
        Me.Label_A06.AutoSize = True
        Me.Label_A06.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_A06.ForeColor = System.Drawing.Color.Black
        Me.Label_A06.Location = New System.Drawing.Point(282, 100)
        Me.Label_A06.Name = "Label_A06"
        Me.Label_A06.Size = New System.Drawing.Size(22, 21)
        Me.Label_A06.TabIndex = 2050
        Me.Label_A06.Text = "~"
        '
        'Time_A01
        '
        Me.Time_A01.CalendarForeColor = System.Drawing.Color.Black
        Me.Time_A01.CalendarMonthBackground = System.Drawing.Color.White
        Me.Time_A01.CustomFormat = "HH시 mm분"
        Me.Time_A01.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Time_A01.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Time_A01.Location = New System.Drawing.Point(166, 95)
        Me.Time_A01.Name = "Time_A01"
        Me.Time_A01.RightToLeftLayout = True
        Me.Time_A01.ShowUpDown = True
        Me.Time_A01.Size = New System.Drawing.Size(110, 29)
        Me.Time_A01.TabIndex = 2049
        Me.Time_A01.Value = New Date(2020, 7, 4, 14, 0, 0, 0)
        '
        'Label_A05
        '
        Me.Label_A05.AutoSize = True
        Me.Label_A05.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_A05.ForeColor = System.Drawing.Color.Black
        Me.Label_A05.Location = New System.Drawing.Point(30, 99)
        Me.Label_A05.Name = "Label_A05"
        Me.Label_A05.Size = New System.Drawing.Size(128, 17)
        Me.Label_A05.TabIndex = 2048
        Me.Label_A05.Text = "당일 시작/종료 시간"
        '
        'Label_A04
        '
        Me.Label_A04.AutoSize = True
        Me.Label_A04.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_A04.ForeColor = System.Drawing.Color.Black
        Me.Label_A04.Location = New System.Drawing.Point(278, 139)
        Me.Label_A04.Name = "Label_A04"
        Me.Label_A04.Size = New System.Drawing.Size(26, 21)
        Me.Label_A04.TabIndex = 2047
        Me.Label_A04.Text = "분"
        '
        'Combo_A01
        '
        Me.Combo_A01.BackColor = System.Drawing.Color.White
        Me.Combo_A01.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Combo_A01.ForeColor = System.Drawing.Color.Black
        Me.Combo_A01.FormattingEnabled = True
        Me.Combo_A01.Items.AddRange(New Object() {"10", "15", "20", "25", "30"})
        Me.Combo_A01.Location = New System.Drawing.Point(166, 135)
        Me.Combo_A01.Name = "Combo_A01"
        Me.Combo_A01.Size = New System.Drawing.Size(107, 29)
        Me.Combo_A01.TabIndex = 2046
        Me.Combo_A01.Text = "20"
        '
        'Label_A03
        '
        Me.Label_A03.AutoSize = True
        Me.Label_A03.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_A03.ForeColor = System.Drawing.Color.Black
        Me.Label_A03.Location = New System.Drawing.Point(56, 141)
        Me.Label_A03.Name = "Label_A03"
        Me.Label_A03.Size = New System.Drawing.Size(99, 17)
        Me.Label_A03.TabIndex = 2045
        Me.Label_A03.Text = "1인당 상담시간"
        '
        'Date_A02
        '
        Me.Date_A02.CalendarFont = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Date_A02.CalendarForeColor = System.Drawing.Color.Black
        Me.Date_A02.CalendarMonthBackground = System.Drawing.Color.White
        Me.Date_A02.CustomFormat = "MM월 dd일 (ddd)"
        Me.Date_A02.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Date_A02.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Date_A02.Location = New System.Drawing.Point(370, 54)
        Me.Date_A02.Name = "Date_A02"
        Me.Date_A02.RightToLeftLayout = True
        Me.Date_A02.Size = New System.Drawing.Size(170, 29)
        Me.Date_A02.TabIndex = 2044
        '
        'Label_A02
        '
        Me.Label_A02.AutoSize = True
        Me.Label_A02.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_A02.ForeColor = System.Drawing.Color.Black
        Me.Label_A02.Location = New System.Drawing.Point(342, 57)
        Me.Label_A02.Name = "Label_A02"
        Me.Label_A02.Size = New System.Drawing.Size(22, 21)
        Me.Label_A02.TabIndex = 2043
        Me.Label_A02.Text = "~"
        '
        'Date_A01
        '
        Me.Date_A01.CalendarFont = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Date_A01.CalendarForeColor = System.Drawing.Color.Black
        Me.Date_A01.CalendarMonthBackground = System.Drawing.Color.White
        Me.Date_A01.CustomFormat = "MM월 dd일 (ddd)"
        Me.Date_A01.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Date_A01.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Date_A01.Location = New System.Drawing.Point(166, 54)
        Me.Date_A01.Name = "Date_A01"
        Me.Date_A01.RightToLeftLayout = True
        Me.Date_A01.Size = New System.Drawing.Size(170, 29)
        Me.Date_A01.TabIndex = 2042
        '
        'Label_A01
        '
        Me.Label_A01.AutoSize = True
        Me.Label_A01.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_A01.ForeColor = System.Drawing.Color.Black
        Me.Label_A01.Location = New System.Drawing.Point(89, 60)
        Me.Label_A01.Name = "Label_A01"
        Me.Label_A01.Size = New System.Drawing.Size(65, 17)
        Me.Label_A01.TabIndex = 2041
        Me.Label_A01.Text = "상담 기간"
        '
        'Button_A02
        '
        Me.Button_A02.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button_A02.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_A02.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_A02.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_A02.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button_A02.FlatAppearance.BorderSize = 0
        Me.Button_A02.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_A02.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_A02.ForeColor = System.Drawing.Color.Black
        Me.Button_A02.Location = New System.Drawing.Point(1133, 248)
        Me.Button_A02.Name = "Button_A02"
        Me.Button_A02.Size = New System.Drawing.Size(86, 30)
        Me.Button_A02.TabIndex = 180
        Me.Button_A02.Text = "조회"
        Me.Button_A02.UseVisualStyleBackColor = False
        Me.Button_A02.Visible = False
        '
        'Button_A03
        '
        Me.Button_A03.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_A03.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button_A03.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_A03.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_A03.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_A03.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button_A03.FlatAppearance.BorderSize = 0
        Me.Button_A03.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_A03.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_A03.ForeColor = System.Drawing.Color.Black
        Me.Button_A03.Location = New System.Drawing.Point(642, 315)
        Me.Button_A03.Name = "Button_A03"
        Me.Button_A03.Size = New System.Drawing.Size(200, 27)
        Me.Button_A03.TabIndex = 2
        Me.Button_A03.Text = "스케줄 저장하기"
        Me.Button_A03.UseVisualStyleBackColor = False
        '
        'Fp_A01
        '
        Me.Fp_A01.AccessibleDescription = "Fp_A01, Sheet1, Row 0, Column 0, "
        Me.Fp_A01.AllowDrop = True
        Me.Fp_A01.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Fp_A01.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Fp_A01.EditModeReplace = True
        Me.Fp_A01.FocusRenderer = FlatFocusIndicatorRenderer1
        Me.Fp_A01.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.Fp_A01.HorizontalScrollBar.Name = ""
        FlatScrollBarRenderer3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Fp_A01.HorizontalScrollBar.Renderer = FlatScrollBarRenderer3
        Me.Fp_A01.HorizontalScrollBar.TabIndex = 474
        Me.Fp_A01.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.Fp_A01.Location = New System.Drawing.Point(10, 360)
        Me.Fp_A01.Name = "Fp_A01"
        Me.Fp_A01.PaintSelectionHeader = False
        Me.Fp_A01.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.Sheet_A01})
        Me.Fp_A01.Size = New System.Drawing.Size(1068, 340)
        Me.Fp_A01.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Office2013
        Me.Fp_A01.TabIndex = 2033
        Me.Fp_A01.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.Fp_A01.VerticalScrollBar.Name = ""
        FlatScrollBarRenderer5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Fp_A01.VerticalScrollBar.Renderer = FlatScrollBarRenderer5
        Me.Fp_A01.VerticalScrollBar.TabIndex = 475
        Me.Fp_A01.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'Sheet_A01
        '
        Me.Sheet_A01.Reset()
        Me.Sheet_A01.SheetName = "Sheet1"
        ' Formulas and custom names must be loaded with R1C1 reference style
        Me.Sheet_A01.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.Sheet_A01.ColumnCount = 0
        Me.Sheet_A01.RowCount = 0
        Me.Sheet_A01.ActiveColumnIndex = -1
        Me.Sheet_A01.ActiveRowIndex = -1
        Me.Sheet_A01.ColumnFooter.Columns.Default.Resizable = False
        Me.Sheet_A01.ColumnFooter.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_A01.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_A01.ColumnFooter.DefaultStyle.Parent = "ColumnFooterFlat"
        Me.Sheet_A01.ColumnFooter.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_A01.ColumnFooterSheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_A01.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_A01.ColumnFooterSheetCornerStyle.Parent = "CornerFooterFlat"
        Me.Sheet_A01.ColumnFooterSheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_A01.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.Sheet_A01.ColumnHeader.Columns.Default.Resizable = False
        Me.Sheet_A01.ColumnHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_A01.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_A01.ColumnHeader.DefaultStyle.Parent = "ColumnHeaderFlat"
        Me.Sheet_A01.ColumnHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_A01.ColumnHeader.Rows.Get(0).Height = 36.0!
        Me.Sheet_A01.Columns.Default.Resizable = False
        Me.Sheet_A01.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_A01.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_A01.DefaultStyle.Parent = "DataAreaDefault"
        Me.Sheet_A01.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_A01.FilterBar.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_A01.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_A01.FilterBar.DefaultStyle.Parent = "FilterBarFlat"
        Me.Sheet_A01.FilterBar.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_A01.FilterBarHeaderStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_A01.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_A01.FilterBarHeaderStyle.Parent = "FilterBarHeaderFlat"
        Me.Sheet_A01.FilterBarHeaderStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_A01.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(201, Byte), Integer)))
        Me.Sheet_A01.RowHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.Sheet_A01.RowHeader.Columns.Default.Resizable = False
        Me.Sheet_A01.RowHeader.Columns.Get(0).Width = 180.0!
        Me.Sheet_A01.RowHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_A01.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_A01.RowHeader.DefaultStyle.Parent = "RowHeaderFlat"
        Me.Sheet_A01.RowHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_A01.RowHeader.Rows.Default.Resizable = False
        Me.Sheet_A01.Rows.Default.Height = 26.0!
        Me.Sheet_A01.Rows.Default.Resizable = False
        Me.Sheet_A01.SheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_A01.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_A01.SheetCornerStyle.Parent = "CornerHeaderFlat"
        Me.Sheet_A01.SheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_A01.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'Panel_03
        '
        Me.Panel_03.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_03.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Panel_03.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Panel_03.Controls.Add(Me.WebE)
        Me.Panel_03.Controls.Add(Me.Web)
        Me.Panel_03.Controls.Add(Me.Button11)
        Me.Panel_03.Controls.Add(Me.Label15)
        Me.Panel_03.Controls.Add(Me.Button10)
        Me.Panel_03.Controls.Add(Me.Label_C01)
        Me.Panel_03.Controls.Add(Me.Button_C01)
        Me.Panel_03.Controls.Add(Me.Fp_C01)
        Me.Panel_03.Location = New System.Drawing.Point(0, 76)
        Me.Panel_03.Name = "Panel_03"
        Me.Panel_03.Size = New System.Drawing.Size(1088, 709)
        Me.Panel_03.TabIndex = 108
        '
        'WebE
        '
        Me.WebE.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebE.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.WebE.CreationProperties = Nothing
        Me.WebE.Cursor = System.Windows.Forms.Cursors.No
        Me.WebE.DefaultBackgroundColor = System.Drawing.Color.White
        Me.WebE.Location = New System.Drawing.Point(11, 162)
        Me.WebE.Name = "WebE"
        Me.WebE.Size = New System.Drawing.Size(1063, 535)
        Me.WebE.TabIndex = 2173
        Me.WebE.Visible = False
        Me.WebE.ZoomFactor = 1.0R
        '
        'Web
        '
        Me.Web.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Web.Location = New System.Drawing.Point(13, 162)
        Me.Web.MinimumSize = New System.Drawing.Size(20, 20)
        Me.Web.Name = "Web"
        Me.Web.Size = New System.Drawing.Size(1063, 514)
        Me.Web.TabIndex = 2174
        Me.Web.Visible = False
        '
        'Button11
        '
        Me.Button11.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button11.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button11.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button11.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button11.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button11.FlatAppearance.BorderSize = 0
        Me.Button11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button11.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button11.ForeColor = System.Drawing.Color.Black
        Me.Button11.Location = New System.Drawing.Point(757, 123)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(287, 30)
        Me.Button11.TabIndex = 2139
        Me.Button11.Text = "상담 확정시간 쪽지 보내기 미리보기"
        Me.Button11.UseVisualStyleBackColor = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label15.Location = New System.Drawing.Point(31, 59)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(140, 17)
        Me.Label15.TabIndex = 2138
        Me.Label15.Text = "상담 확정 시간표 조회"
        '
        'Button10
        '
        Me.Button10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button10.BackColor = System.Drawing.Color.Transparent
        Me.Button10.BackgroundImage = CType(resources.GetObject("Button10.BackgroundImage"), System.Drawing.Image)
        Me.Button10.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button10.FlatAppearance.BorderSize = 0
        Me.Button10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button10.Location = New System.Drawing.Point(1028, 13)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(44, 45)
        Me.Button10.TabIndex = 2137
        Me.Button10.UseVisualStyleBackColor = False
        '
        'Label_C01
        '
        Me.Label_C01.AutoSize = True
        Me.Label_C01.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_C01.Location = New System.Drawing.Point(31, 20)
        Me.Label_C01.Name = "Label_C01"
        Me.Label_C01.Size = New System.Drawing.Size(138, 21)
        Me.Label_C01.TabIndex = 2062
        Me.Label_C01.Text = "제목 : 상담스케줄"
        '
        'Button_C01
        '
        Me.Button_C01.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button_C01.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_C01.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_C01.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_C01.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button_C01.FlatAppearance.BorderSize = 0
        Me.Button_C01.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_C01.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_C01.ForeColor = System.Drawing.Color.Black
        Me.Button_C01.Location = New System.Drawing.Point(903, 86)
        Me.Button_C01.Name = "Button_C01"
        Me.Button_C01.Size = New System.Drawing.Size(68, 30)
        Me.Button_C01.TabIndex = 2060
        Me.Button_C01.Text = "조회"
        Me.Button_C01.UseVisualStyleBackColor = False
        Me.Button_C01.Visible = False
        '
        'Fp_C01
        '
        Me.Fp_C01.AccessibleDescription = "Fp_C01, Sheet1, Row 0, Column 0, "
        Me.Fp_C01.AllowDrop = True
        Me.Fp_C01.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Fp_C01.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Fp_C01.EditModeReplace = True
        Me.Fp_C01.FocusRenderer = FlatFocusIndicatorRenderer1
        Me.Fp_C01.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.Fp_C01.HorizontalScrollBar.Name = ""
        FlatScrollBarRenderer4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Fp_C01.HorizontalScrollBar.Renderer = FlatScrollBarRenderer4
        Me.Fp_C01.HorizontalScrollBar.TabIndex = 522
        Me.Fp_C01.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.Fp_C01.Location = New System.Drawing.Point(10, 159)
        Me.Fp_C01.Name = "Fp_C01"
        Me.Fp_C01.PaintSelectionHeader = False
        Me.Fp_C01.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.Sheet_C01})
        Me.Fp_C01.Size = New System.Drawing.Size(1068, 539)
        Me.Fp_C01.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Office2013
        Me.Fp_C01.TabIndex = 2061
        Me.Fp_C01.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.Fp_C01.VerticalScrollBar.Name = ""
        FlatScrollBarRenderer6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Fp_C01.VerticalScrollBar.Renderer = FlatScrollBarRenderer6
        Me.Fp_C01.VerticalScrollBar.TabIndex = 523
        Me.Fp_C01.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'Sheet_C01
        '
        Me.Sheet_C01.Reset()
        Me.Sheet_C01.SheetName = "Sheet1"
        ' Formulas and custom names must be loaded with R1C1 reference style
        Me.Sheet_C01.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.Sheet_C01.ColumnCount = 10
        Me.Sheet_C01.RowCount = 1
        TextCellType1.AllowEditorVerticalAlign = True
        TextCellType1.Multiline = True
        TextCellType1.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 0).CellType = TextCellType1
        Me.Sheet_C01.Cells.Get(0, 0).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        TextCellType2.AllowEditorVerticalAlign = True
        TextCellType2.Multiline = True
        TextCellType2.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 1).CellType = TextCellType2
        Me.Sheet_C01.Cells.Get(0, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        TextCellType3.AllowEditorVerticalAlign = True
        TextCellType3.Multiline = True
        TextCellType3.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 2).CellType = TextCellType3
        Me.Sheet_C01.Cells.Get(0, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        TextCellType4.AllowEditorVerticalAlign = True
        TextCellType4.Multiline = True
        TextCellType4.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 3).CellType = TextCellType4
        Me.Sheet_C01.Cells.Get(0, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        TextCellType5.AllowEditorVerticalAlign = True
        TextCellType5.Multiline = True
        TextCellType5.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 4).CellType = TextCellType5
        Me.Sheet_C01.Cells.Get(0, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        TextCellType6.AllowEditorVerticalAlign = True
        TextCellType6.Multiline = True
        TextCellType6.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 5).CellType = TextCellType6
        Me.Sheet_C01.Cells.Get(0, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        TextCellType7.AllowEditorVerticalAlign = True
        TextCellType7.Multiline = True
        TextCellType7.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 6).CellType = TextCellType7
        Me.Sheet_C01.Cells.Get(0, 6).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        TextCellType8.AllowEditorVerticalAlign = True
        TextCellType8.Multiline = True
        TextCellType8.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 7).CellType = TextCellType8
        Me.Sheet_C01.Cells.Get(0, 7).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        TextCellType9.AllowEditorVerticalAlign = True
        TextCellType9.Multiline = True
        TextCellType9.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 8).CellType = TextCellType9
        Me.Sheet_C01.Cells.Get(0, 8).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        TextCellType10.AllowEditorVerticalAlign = True
        TextCellType10.Multiline = True
        TextCellType10.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 9).CellType = TextCellType10
        Me.Sheet_C01.Cells.Get(0, 9).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Sheet_C01.ColumnFooter.Columns.Default.Resizable = False
        Me.Sheet_C01.ColumnFooter.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_C01.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_C01.ColumnFooter.DefaultStyle.Parent = "ColumnFooterFlat"
        Me.Sheet_C01.ColumnFooter.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_C01.ColumnFooterSheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_C01.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_C01.ColumnFooterSheetCornerStyle.Parent = "CornerFooterFlat"
        Me.Sheet_C01.ColumnFooterSheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_C01.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.Sheet_C01.ColumnHeader.Columns.Default.Resizable = False
        Me.Sheet_C01.ColumnHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_C01.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_C01.ColumnHeader.DefaultStyle.Parent = "ColumnHeaderFlat"
        Me.Sheet_C01.ColumnHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_C01.ColumnHeader.Rows.Get(0).Height = 36.0!
        Me.Sheet_C01.Columns.Default.Resizable = False
        TextCellType11.AllowEditorVerticalAlign = True
        TextCellType11.Multiline = True
        TextCellType11.WordWrap = True
        Me.Sheet_C01.Columns.Get(0).CellType = TextCellType11
        Me.Sheet_C01.Columns.Get(0).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        TextCellType12.AllowEditorVerticalAlign = True
        TextCellType12.Multiline = True
        TextCellType12.WordWrap = True
        Me.Sheet_C01.Columns.Get(1).CellType = TextCellType12
        Me.Sheet_C01.Columns.Get(1).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        TextCellType13.AllowEditorVerticalAlign = True
        TextCellType13.Multiline = True
        TextCellType13.WordWrap = True
        Me.Sheet_C01.Columns.Get(2).CellType = TextCellType13
        Me.Sheet_C01.Columns.Get(2).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        TextCellType14.AllowEditorVerticalAlign = True
        TextCellType14.Multiline = True
        TextCellType14.WordWrap = True
        Me.Sheet_C01.Columns.Get(3).CellType = TextCellType14
        Me.Sheet_C01.Columns.Get(3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        TextCellType15.AllowEditorVerticalAlign = True
        TextCellType15.Multiline = True
        TextCellType15.WordWrap = True
        Me.Sheet_C01.Columns.Get(4).CellType = TextCellType15
        Me.Sheet_C01.Columns.Get(4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        TextCellType16.AllowEditorVerticalAlign = True
        TextCellType16.Multiline = True
        TextCellType16.WordWrap = True
        Me.Sheet_C01.Columns.Get(5).CellType = TextCellType16
        Me.Sheet_C01.Columns.Get(5).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        TextCellType17.AllowEditorVerticalAlign = True
        TextCellType17.Multiline = True
        TextCellType17.WordWrap = True
        Me.Sheet_C01.Columns.Get(6).CellType = TextCellType17
        Me.Sheet_C01.Columns.Get(6).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        TextCellType18.AllowEditorVerticalAlign = True
        TextCellType18.Multiline = True
        TextCellType18.WordWrap = True
        Me.Sheet_C01.Columns.Get(7).CellType = TextCellType18
        Me.Sheet_C01.Columns.Get(7).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        TextCellType19.AllowEditorVerticalAlign = True
        TextCellType19.Multiline = True
        TextCellType19.WordWrap = True
        Me.Sheet_C01.Columns.Get(8).CellType = TextCellType19
        Me.Sheet_C01.Columns.Get(8).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        TextCellType20.AllowEditorVerticalAlign = True
        TextCellType20.Multiline = True
        TextCellType20.WordWrap = True
        Me.Sheet_C01.Columns.Get(9).CellType = TextCellType20
        Me.Sheet_C01.Columns.Get(9).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Sheet_C01.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_C01.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_C01.DefaultStyle.Parent = "DataAreaDefault"
        Me.Sheet_C01.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_C01.FilterBar.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_C01.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_C01.FilterBar.DefaultStyle.Parent = "FilterBarFlat"
        Me.Sheet_C01.FilterBar.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_C01.FilterBarHeaderStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_C01.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_C01.FilterBarHeaderStyle.Parent = "FilterBarHeaderFlat"
        Me.Sheet_C01.FilterBarHeaderStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_C01.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(201, Byte), Integer)))
        Me.Sheet_C01.RowHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.Sheet_C01.RowHeader.Columns.Default.Resizable = False
        Me.Sheet_C01.RowHeader.Columns.Get(0).Width = 180.0!
        Me.Sheet_C01.RowHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_C01.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_C01.RowHeader.DefaultStyle.Parent = "RowHeaderFlat"
        Me.Sheet_C01.RowHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_C01.RowHeader.Rows.Default.Resizable = False
        Me.Sheet_C01.RowHeader.Visible = False
        Me.Sheet_C01.Rows.Default.Height = 26.0!
        Me.Sheet_C01.Rows.Default.Resizable = False
        TextCellType21.AllowEditorVerticalAlign = True
        TextCellType21.Multiline = True
        TextCellType21.WordWrap = True
        Me.Sheet_C01.Rows.Get(0).CellType = TextCellType21
        Me.Sheet_C01.Rows.Get(0).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.Sheet_C01.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.Single
        Me.Sheet_C01.SheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_C01.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_C01.SheetCornerStyle.Parent = "CornerHeaderFlat"
        Me.Sheet_C01.SheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_C01.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'Panel_04
        '
        Me.Panel_04.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_04.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Panel_04.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Panel_04.Controls.Add(Me.Label11)
        Me.Panel_04.Controls.Add(Me.Label12)
        Me.Panel_04.Controls.Add(Me.Button1)
        Me.Panel_04.Controls.Add(Me.FpSpread1)
        Me.Panel_04.Location = New System.Drawing.Point(0, 76)
        Me.Panel_04.Name = "Panel_04"
        Me.Panel_04.Size = New System.Drawing.Size(1088, 709)
        Me.Panel_04.TabIndex = 2064
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label11.Location = New System.Drawing.Point(16, 71)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(179, 20)
        Me.Label11.TabIndex = 2063
        Me.Label11.Text = "안내장 발송 및 신청 받기"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label12.Location = New System.Drawing.Point(17, 21)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(179, 20)
        Me.Label12.TabIndex = 2062
        Me.Label12.Text = "안내장 발송 및 신청 받기"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.Black
        Me.Button1.Location = New System.Drawing.Point(1194, 66)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(68, 30)
        Me.Button1.TabIndex = 2060
        Me.Button1.Text = "조회"
        Me.Button1.UseVisualStyleBackColor = False
        Me.Button1.Visible = False
        '
        'FpSpread1
        '
        Me.FpSpread1.AccessibleDescription = "Fp_A01, Sheet1, Row 0, Column 0, "
        Me.FpSpread1.AllowDrop = True
        Me.FpSpread1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FpSpread1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FpSpread1.EditModeReplace = True
        Me.FpSpread1.FocusRenderer = FlatFocusIndicatorRenderer1
        Me.FpSpread1.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.FpSpread1.HorizontalScrollBar.Name = ""
        FlatScrollBarRenderer7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.FpSpread1.HorizontalScrollBar.Renderer = FlatScrollBarRenderer7
        Me.FpSpread1.HorizontalScrollBar.TabIndex = 504
        Me.FpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.FpSpread1.Location = New System.Drawing.Point(10, 102)
        Me.FpSpread1.Name = "FpSpread1"
        Me.FpSpread1.PaintSelectionHeader = False
        Me.FpSpread1.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.SheetView1})
        Me.FpSpread1.Size = New System.Drawing.Size(1068, 598)
        Me.FpSpread1.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Office2013
        Me.FpSpread1.TabIndex = 2061
        Me.FpSpread1.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.FpSpread1.VerticalScrollBar.Name = ""
        FlatScrollBarRenderer8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.FpSpread1.VerticalScrollBar.Renderer = FlatScrollBarRenderer8
        Me.FpSpread1.VerticalScrollBar.TabIndex = 505
        Me.FpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'SheetView1
        '
        Me.SheetView1.Reset()
        Me.SheetView1.SheetName = "Sheet1"
        ' Formulas and custom names must be loaded with R1C1 reference style
        Me.SheetView1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.SheetView1.ColumnCount = 0
        Me.SheetView1.RowCount = 0
        Me.SheetView1.ActiveColumnIndex = -1
        Me.SheetView1.ActiveRowIndex = -1
        Me.SheetView1.ColumnFooter.Columns.Default.Resizable = False
        Me.SheetView1.ColumnFooter.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.SheetView1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SheetView1.ColumnFooter.DefaultStyle.Parent = "ColumnFooterFlat"
        Me.SheetView1.ColumnFooter.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.SheetView1.ColumnFooterSheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.SheetView1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SheetView1.ColumnFooterSheetCornerStyle.Parent = "CornerFooterFlat"
        Me.SheetView1.ColumnFooterSheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.SheetView1.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.SheetView1.ColumnHeader.Columns.Default.Resizable = False
        Me.SheetView1.ColumnHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.SheetView1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SheetView1.ColumnHeader.DefaultStyle.Parent = "ColumnHeaderFlat"
        Me.SheetView1.ColumnHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.SheetView1.ColumnHeader.Rows.Get(0).Height = 36.0!
        Me.SheetView1.Columns.Default.Resizable = False
        Me.SheetView1.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.SheetView1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SheetView1.DefaultStyle.Parent = "DataAreaDefault"
        Me.SheetView1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.SheetView1.FilterBar.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.SheetView1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SheetView1.FilterBar.DefaultStyle.Parent = "FilterBarFlat"
        Me.SheetView1.FilterBar.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.SheetView1.FilterBarHeaderStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.SheetView1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SheetView1.FilterBarHeaderStyle.Parent = "FilterBarHeaderFlat"
        Me.SheetView1.FilterBarHeaderStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.SheetView1.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(201, Byte), Integer)))
        Me.SheetView1.RowHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.SheetView1.RowHeader.Columns.Default.Resizable = False
        Me.SheetView1.RowHeader.Columns.Get(0).Width = 180.0!
        Me.SheetView1.RowHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.SheetView1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SheetView1.RowHeader.DefaultStyle.Parent = "RowHeaderFlat"
        Me.SheetView1.RowHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.SheetView1.RowHeader.Rows.Default.Resizable = False
        Me.SheetView1.RowHeader.Visible = False
        Me.SheetView1.Rows.Default.Height = 26.0!
        Me.SheetView1.Rows.Default.Resizable = False
        Me.SheetView1.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.Single
        Me.SheetView1.SheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.SheetView1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SheetView1.SheetCornerStyle.Parent = "CornerHeaderFlat"
        Me.SheetView1.SheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.SheetView1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'Panel_Low
        '
        Me.Panel_Low.BackgroundImage = CType(resources.GetObject("Panel_Low.BackgroundImage"), System.Drawing.Image)
        Me.Panel_Low.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_Low.Location = New System.Drawing.Point(0, 785)
        Me.Panel_Low.Name = "Panel_Low"
        Me.Panel_Low.Size = New System.Drawing.Size(1088, 25)
        Me.Panel_Low.TabIndex = 106
        '
        'Panel_Title
        '
        Me.Panel_Title.BackColor = System.Drawing.Color.Black
        Me.Panel_Title.BackgroundImage = CType(resources.GetObject("Panel_Title.BackgroundImage"), System.Drawing.Image)
        Me.Panel_Title.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel_Title.Controls.Add(Me.Button12)
        Me.Panel_Title.Controls.Add(Me.Button_04)
        Me.Panel_Title.Controls.Add(Me.Button_02)
        Me.Panel_Title.Controls.Add(Me.Button2)
        Me.Panel_Title.Controls.Add(Me.Button_03)
        Me.Panel_Title.Controls.Add(Me.Button_01)
        Me.Panel_Title.Controls.Add(Me.Picture_Close)
        Me.Panel_Title.Controls.Add(Me.Picture_Min)
        Me.Panel_Title.Controls.Add(Me.Label_Title)
        Me.Panel_Title.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Title.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Title.Name = "Panel_Title"
        Me.Panel_Title.Size = New System.Drawing.Size(1088, 76)
        Me.Panel_Title.TabIndex = 102
        '
        'Button12
        '
        Me.Button12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button12.AutoSize = True
        Me.Button12.BackColor = System.Drawing.Color.Transparent
        Me.Button12.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button12.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.Button12.FlatAppearance.BorderSize = 0
        Me.Button12.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.Button12.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(143, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.Button12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button12.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button12.ForeColor = System.Drawing.Color.White
        Me.Button12.Location = New System.Drawing.Point(874, 33)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(199, 41)
        Me.Button12.TabIndex = 2079
        Me.Button12.Text = "5. 학급요록/상담"
        Me.Button12.UseVisualStyleBackColor = False
        '
        'Button_04
        '
        Me.Button_04.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_04.AutoSize = True
        Me.Button_04.BackColor = System.Drawing.Color.Transparent
        Me.Button_04.ContextMenuStrip = Me.hs
        Me.Button_04.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_04.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.Button_04.FlatAppearance.BorderSize = 0
        Me.Button_04.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.Button_04.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(143, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.Button_04.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_04.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_04.ForeColor = System.Drawing.Color.White
        Me.Button_04.Location = New System.Drawing.Point(223, 33)
        Me.Button_04.Name = "Button_04"
        Me.Button_04.Size = New System.Drawing.Size(232, 41)
        Me.Button_04.TabIndex = 2078
        Me.Button_04.Text = "2. 안내장 발송 및 신청 받기"
        Me.Button_04.UseVisualStyleBackColor = False
        '
        'hs
        '
        Me.hs.BackColor = System.Drawing.Color.White
        Me.hs.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.hs.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.hs.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SEL20, Me.ToolStripSeparator3, Me.SEL10, Me.ToolStripSeparator1})
        Me.hs.Name = "ContextMenuStrip2"
        Me.hs.Size = New System.Drawing.Size(227, 68)
        '
        'SEL20
        '
        Me.SEL20.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.SEL20.ForeColor = System.Drawing.Color.Black
        Me.SEL20.Image = Resource_Messenger.explor
        Me.SEL20.Name = "SEL20"
        Me.SEL20.Size = New System.Drawing.Size(226, 26)
        Me.SEL20.Text = "웹게시판 가정통신문 보내기"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(223, 6)
        '
        'SEL10
        '
        Me.SEL10.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.SEL10.ForeColor = System.Drawing.Color.Black
        Me.SEL10.Image = Global.My.Resources.Resources.han
        Me.SEL10.Name = "SEL10"
        Me.SEL10.Size = New System.Drawing.Size(226, 26)
        Me.SEL10.Text = "Hwp 가정통신문 보내기"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(223, 6)
        Me.ToolStripSeparator1.Visible = False
        '
        'Button_02
        '
        Me.Button_02.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_02.AutoSize = True
        Me.Button_02.BackColor = System.Drawing.Color.Transparent
        Me.Button_02.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_02.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.Button_02.FlatAppearance.BorderSize = 0
        Me.Button_02.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.Button_02.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(143, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.Button_02.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_02.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_02.ForeColor = System.Drawing.Color.White
        Me.Button_02.Location = New System.Drawing.Point(463, 33)
        Me.Button_02.Name = "Button_02"
        Me.Button_02.Size = New System.Drawing.Size(188, 41)
        Me.Button_02.TabIndex = 2076
        Me.Button_02.Text = "3. 신청 결과  및 조정"
        Me.Button_02.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(736, -1)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(149, 36)
        Me.Button2.TabIndex = 2077
        Me.Button2.Text = "상담 신청 테스트"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'Button_03
        '
        Me.Button_03.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_03.AutoSize = True
        Me.Button_03.BackColor = System.Drawing.Color.Transparent
        Me.Button_03.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_03.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.Button_03.FlatAppearance.BorderSize = 0
        Me.Button_03.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.Button_03.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(143, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.Button_03.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_03.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_03.ForeColor = System.Drawing.Color.White
        Me.Button_03.Location = New System.Drawing.Point(661, 33)
        Me.Button_03.Name = "Button_03"
        Me.Button_03.Size = New System.Drawing.Size(204, 41)
        Me.Button_03.TabIndex = 2074
        Me.Button_03.Text = "4. 최종결과 및 쪽지발송"
        Me.Button_03.UseVisualStyleBackColor = False
        '
        'Button_01
        '
        Me.Button_01.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_01.AutoSize = True
        Me.Button_01.BackColor = System.Drawing.Color.Transparent
        Me.Button_01.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_01.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.Button_01.FlatAppearance.BorderSize = 0
        Me.Button_01.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.Button_01.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(143, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.Button_01.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_01.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_01.ForeColor = System.Drawing.Color.White
        Me.Button_01.Location = New System.Drawing.Point(4, 33)
        Me.Button_01.Name = "Button_01"
        Me.Button_01.Size = New System.Drawing.Size(212, 41)
        Me.Button_01.TabIndex = 2073
        Me.Button_01.Text = "1. 상담 계획 시간대 설정"
        Me.Button_01.UseVisualStyleBackColor = False
        '
        'Picture_Close
        '
        Me.Picture_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Picture_Close.BackColor = System.Drawing.Color.Transparent
        Me.Picture_Close.BackgroundImage = CType(resources.GetObject("Picture_Close.BackgroundImage"), System.Drawing.Image)
        Me.Picture_Close.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Picture_Close.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Picture_Close.Location = New System.Drawing.Point(1046, 0)
        Me.Picture_Close.Name = "Picture_Close"
        Me.Picture_Close.Size = New System.Drawing.Size(42, 25)
        Me.Picture_Close.TabIndex = 116
        Me.Picture_Close.TabStop = False
        '
        'Picture_Min
        '
        Me.Picture_Min.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Picture_Min.BackColor = System.Drawing.Color.Transparent
        Me.Picture_Min.BackgroundImage = CType(resources.GetObject("Picture_Min.BackgroundImage"), System.Drawing.Image)
        Me.Picture_Min.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Picture_Min.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Picture_Min.Location = New System.Drawing.Point(1004, 0)
        Me.Picture_Min.Name = "Picture_Min"
        Me.Picture_Min.Size = New System.Drawing.Size(42, 25)
        Me.Picture_Min.TabIndex = 115
        Me.Picture_Min.TabStop = False
        '
        'Label_Title
        '
        Me.Label_Title.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Title.AutoSize = True
        Me.Label_Title.BackColor = System.Drawing.Color.Transparent
        Me.Label_Title.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_Title.ForeColor = System.Drawing.Color.AliceBlue
        Me.Label_Title.Location = New System.Drawing.Point(6, 10)
        Me.Label_Title.Name = "Label_Title"
        Me.Label_Title.Size = New System.Drawing.Size(114, 17)
        Me.Label_Title.TabIndex = 95
        Me.Label_Title.Text = "EasyeduTogether"
        '
        'Label_Info
        '
        Me.Label_Info.AutoSize = True
        Me.Label_Info.BackColor = System.Drawing.Color.Transparent
        Me.Label_Info.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_Info.ForeColor = System.Drawing.Color.Black
        Me.Label_Info.Location = New System.Drawing.Point(4, 7)
        Me.Label_Info.Name = "Label_Info"
        Me.Label_Info.Size = New System.Drawing.Size(25, 12)
        Me.Label_Info.TabIndex = 96
        Me.Label_Info.Text = "     "
        '
        '신청정보삭제ToolStripMenuItem
        '
        Me.신청정보삭제ToolStripMenuItem.Name = "신청정보삭제ToolStripMenuItem"
        Me.신청정보삭제ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.신청정보삭제ToolStripMenuItem.Text = "신청정보 삭제"
        '
        'Form_상담스케줄
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1090, 812)
        Me.Controls.Add(Me.Panel_Out)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(1060, 733)
        Me.Name = "Form_상담스케줄"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "상담 시간표 관리"
        Me.Panel_Out.ResumeLayout(False)
        Me.Panel_02.ResumeLayout(False)
        Me.Panel_02.PerformLayout()
        CType(Me.Fp_B01, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Popup_B01.ResumeLayout(False)
        CType(Me.Sheet_B01, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_01.ResumeLayout(False)
        Me.Panel_01.PerformLayout()
        CType(Me.Fp_A01, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet_A01, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_03.ResumeLayout(False)
        Me.Panel_03.PerformLayout()
        CType(Me.WebE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Fp_C01, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet_C01, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_04.ResumeLayout(False)
        Me.Panel_04.PerformLayout()
        CType(Me.FpSpread1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SheetView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Title.ResumeLayout(False)
        Me.Panel_Title.PerformLayout()
        Me.hs.ResumeLayout(False)
        CType(Me.Picture_Close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture_Min, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel_Out As System.Windows.Forms.Panel
    Friend WithEvents Panel_Title As System.Windows.Forms.Panel
    Friend WithEvents Label_Title As System.Windows.Forms.Label
    Friend WithEvents Panel_01 As System.Windows.Forms.Panel
    Friend WithEvents Panel_Low As System.Windows.Forms.Panel
    Friend WithEvents Label_Info As System.Windows.Forms.Label
    Friend WithEvents Picture_Close As System.Windows.Forms.PictureBox
    Friend WithEvents Picture_Min As System.Windows.Forms.PictureBox
    Friend WithEvents Button_03 As System.Windows.Forms.Button
    Friend WithEvents Button_01 As System.Windows.Forms.Button
    Friend WithEvents Button_A03 As System.Windows.Forms.Button
    Friend WithEvents Panel_02 As System.Windows.Forms.Panel
    Friend WithEvents Button_A02 As System.Windows.Forms.Button
    Friend WithEvents Panel_03 As System.Windows.Forms.Panel
    Private WithEvents Fp_A01 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents Sheet_A01 As FarPoint.Win.Spread.SheetView
    Friend WithEvents Button_02 As System.Windows.Forms.Button
    Friend WithEvents Label_A01 As System.Windows.Forms.Label
    Friend WithEvents Date_A01 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label_A02 As System.Windows.Forms.Label
    Friend WithEvents Date_A02 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Combo_A01 As System.Windows.Forms.ComboBox
    Friend WithEvents Label_A03 As System.Windows.Forms.Label
    Friend WithEvents Label_A04 As System.Windows.Forms.Label
    Friend WithEvents Time_A02 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label_A06 As System.Windows.Forms.Label
    Friend WithEvents Time_A01 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label_A05 As System.Windows.Forms.Label
    Friend WithEvents Button_A01 As System.Windows.Forms.Button
    Friend WithEvents Check_A01 As System.Windows.Forms.CheckBox
    Friend WithEvents Label_B01 As System.Windows.Forms.Label
    Friend WithEvents Button_B01 As System.Windows.Forms.Button
    Friend WithEvents Button_B02 As System.Windows.Forms.Button
    Private WithEvents Fp_B01 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents Sheet_B01 As FarPoint.Win.Spread.SheetView
    Friend WithEvents Button_B03 As System.Windows.Forms.Button
    Friend WithEvents Popup_B01 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Menu_B01 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button_C01 As System.Windows.Forms.Button
    Private WithEvents Fp_C01 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents Sheet_C01 As FarPoint.Win.Spread.SheetView
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button_B04 As System.Windows.Forms.Button
    Friend WithEvents Button_B05 As System.Windows.Forms.Button
    Friend WithEvents Button_04 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents 신청타이틀 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Panel_04 As System.Windows.Forms.Panel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Private WithEvents FpSpread1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SheetView1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents hs As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SEL10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SEL20 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents xKEY As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Time_A03 As System.Windows.Forms.DateTimePicker
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents 주말 As System.Windows.Forms.CheckBox
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label_C01 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Combo_A011 As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Time_A031 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents Html1 As MSDN.Html.Editor.HtmlEditorControl
    Friend WithEvents WebE As Microsoft.Web.WebView2.WinForms.WebView2
    Friend WithEvents Web As System.Windows.Forms.WebBrowser
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents 신청정보삭제ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
