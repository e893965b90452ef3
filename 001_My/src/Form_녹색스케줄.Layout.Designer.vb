Partial Class Form_녹색스케줄
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim FlatFocusIndicatorRenderer1 As FarPoint.Win.Spread.FlatFocusIndicatorRenderer = New FarPoint.Win.Spread.FlatFocusIndicatorRenderer()
        Dim FlatScrollBarRenderer1 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Dim FlatScrollBarRenderer2 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_녹색스케줄))
        Dim FlatScrollBarRenderer3 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Dim FlatScrollBarRenderer4 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Dim TextCellType13 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType14 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType15 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType16 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType17 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType18 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType19 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType20 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType21 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType22 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType23 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType24 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType25 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType26 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType27 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType28 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType29 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType30 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType31 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType32 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType33 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim FlatScrollBarRenderer5 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Dim FlatScrollBarRenderer6 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Dim FlatScrollBarRenderer7 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Dim FlatScrollBarRenderer8 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Me.Panel_Out = New System.Windows.Forms.Panel()
        Me.Panel_01 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Fp_A01 = New FarPoint.Win.Spread.FpSpread()
        Me.Sheet_A01 = New FarPoint.Win.Spread.SheetView()
        Me.Button_A03 = New System.Windows.Forms.Button()
        Me.Label_A01 = New System.Windows.Forms.Label()
        Me.Date_A01 = New System.Windows.Forms.DateTimePicker()
        Me.Label_A02 = New System.Windows.Forms.Label()
        Me.Date_A02 = New System.Windows.Forms.DateTimePicker()
        Me.Check_A01 = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.주말 = New System.Windows.Forms.CheckBox()
        Me.Time_A03 = New System.Windows.Forms.DateTimePicker()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Time_A031 = New System.Windows.Forms.DateTimePicker()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Button_A02 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Text_placeName4 = New System.Windows.Forms.TextBox()
        Me.Label_A03 = New System.Windows.Forms.Label()
        Me.Label_A05 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Time_A01 = New System.Windows.Forms.DateTimePicker()
        Me.Label_A06 = New System.Windows.Forms.Label()
        Me.Time_A02 = New System.Windows.Forms.DateTimePicker()
        Me.Button_A01 = New System.Windows.Forms.Button()
        Me.Combo_menCnt8 = New System.Windows.Forms.ComboBox()
        Me.신청타이틀 = New System.Windows.Forms.ComboBox()
        Me.Text_placeName8 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Combo_menCnt7 = New System.Windows.Forms.ComboBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Text_placeName7 = New System.Windows.Forms.TextBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Combo_menCnt6 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Combo_menCnt5 = New System.Windows.Forms.ComboBox()
        Me.Combo_menCnt2 = New System.Windows.Forms.ComboBox()
        Me.Combo_menCnt3 = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Combo_menCnt4 = New System.Windows.Forms.ComboBox()
        Me.Combo_menCnt1 = New System.Windows.Forms.ComboBox()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Text_placeName6 = New System.Windows.Forms.TextBox()
        Me.Text_placeName1 = New System.Windows.Forms.TextBox()
        Me.Text_placeName5 = New System.Windows.Forms.TextBox()
        Me.Text_placeName2 = New System.Windows.Forms.TextBox()
        Me.Text_placeName3 = New System.Windows.Forms.TextBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Html1 = New MSDN.Html.Editor.HtmlEditorControl()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.xKEY = New System.Windows.Forms.ComboBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label_A04 = New System.Windows.Forms.Label()
        Me.Panel_03 = New System.Windows.Forms.Panel()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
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
        Me.Panel_02 = New System.Windows.Forms.Panel()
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
        Me.Panel_Low = New System.Windows.Forms.Panel()
        Me.Panel_Title = New System.Windows.Forms.Panel()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button_04 = New System.Windows.Forms.Button()
        Me.Button_02 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button_03 = New System.Windows.Forms.Button()
        Me.Button_01 = New System.Windows.Forms.Button()
        Me.Picture_Close = New System.Windows.Forms.PictureBox()
        Me.Picture_Min = New System.Windows.Forms.PictureBox()
        Me.Label_Title = New System.Windows.Forms.Label()
        Me.Label_Info = New System.Windows.Forms.Label()
        Me.hs = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SEL20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.SEL10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Panel_Out.SuspendLayout()
        Me.Panel_01.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.Fp_A01, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet_A01, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel_03.SuspendLayout()
        CType(Me.Fp_C01, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet_C01, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_04.SuspendLayout()
        CType(Me.FpSpread1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SheetView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_02.SuspendLayout()
        CType(Me.Fp_B01, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Popup_B01.SuspendLayout()
        CType(Me.Sheet_B01, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Title.SuspendLayout()
        CType(Me.Picture_Close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture_Min, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.hs.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_Out
        '
        Me.Panel_Out.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel_Out.BackColor = System.Drawing.Color.White
        Me.Panel_Out.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_Out.Controls.Add(Me.Panel_01)
        Me.Panel_Out.Controls.Add(Me.Panel_03)
        Me.Panel_Out.Controls.Add(Me.Panel_04)
        Me.Panel_Out.Controls.Add(Me.Panel_02)
        Me.Panel_Out.Controls.Add(Me.Panel_Low)
        Me.Panel_Out.Controls.Add(Me.Panel_Title)
        Me.Panel_Out.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Out.Name = "Panel_Out"
        Me.Panel_Out.Size = New System.Drawing.Size(1060, 812)
        Me.Panel_Out.TabIndex = 103
        '
        'Panel_01
        '
        Me.Panel_01.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel_01.BackColor = System.Drawing.Color.Ivory
        Me.Panel_01.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Panel_01.Controls.Add(Me.Panel2)
        Me.Panel_01.Controls.Add(Me.Panel1)
        Me.Panel_01.Controls.Add(Me.CheckBox5)
        Me.Panel_01.Controls.Add(Me.CheckBox4)
        Me.Panel_01.Controls.Add(Me.CheckBox2)
        Me.Panel_01.Controls.Add(Me.Label1)
        Me.Panel_01.Controls.Add(Me.Html1)
        Me.Panel_01.Controls.Add(Me.ComboBox1)
        Me.Panel_01.Controls.Add(Me.CheckBox3)
        Me.Panel_01.Controls.Add(Me.RichTextBox1)
        Me.Panel_01.Controls.Add(Me.xKEY)
        Me.Panel_01.Controls.Add(Me.Button7)
        Me.Panel_01.Controls.Add(Me.CheckBox1)
        Me.Panel_01.Controls.Add(Me.ComboBox2)
        Me.Panel_01.Controls.Add(Me.Button4)
        Me.Panel_01.Controls.Add(Me.Label_A04)
        Me.Panel_01.ForeColor = System.Drawing.Color.DimGray
        Me.Panel_01.Location = New System.Drawing.Point(3, 76)
        Me.Panel_01.Name = "Panel_01"
        Me.Panel_01.Size = New System.Drawing.Size(1058, 709)
        Me.Panel_01.TabIndex = 98
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.LemonChiffon
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.Button6)
        Me.Panel2.Controls.Add(Me.Button17)
        Me.Panel2.Controls.Add(Me.Label13)
        Me.Panel2.Controls.Add(Me.Fp_A01)
        Me.Panel2.Controls.Add(Me.Button_A03)
        Me.Panel2.Controls.Add(Me.Label_A01)
        Me.Panel2.Controls.Add(Me.Date_A01)
        Me.Panel2.Controls.Add(Me.Label_A02)
        Me.Panel2.Controls.Add(Me.Date_A02)
        Me.Panel2.Controls.Add(Me.Check_A01)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.주말)
        Me.Panel2.Controls.Add(Me.Time_A03)
        Me.Panel2.Controls.Add(Me.Label16)
        Me.Panel2.Controls.Add(Me.Time_A031)
        Me.Panel2.Controls.Add(Me.Label14)
        Me.Panel2.Controls.Add(Me.Button_A02)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Location = New System.Drawing.Point(12, 291)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(914, 398)
        Me.Panel2.TabIndex = 2182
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
        Me.Button6.Location = New System.Drawing.Point(675, 123)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(304, 25)
        Me.Button6.TabIndex = 2128
        Me.Button6.Text = "조회"
        Me.Button6.UseVisualStyleBackColor = False
        Me.Button6.Visible = False
        '
        'Button17
        '
        Me.Button17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button17.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button17.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button17.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button17.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button17.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button17.FlatAppearance.BorderSize = 0
        Me.Button17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button17.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button17.ForeColor = System.Drawing.Color.White
        Me.Button17.Location = New System.Drawing.Point(540, 60)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(79, 27)
        Me.Button17.TabIndex = 2184
        Me.Button17.Text = "조회"
        Me.Button17.UseVisualStyleBackColor = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("맑은 고딕", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.DarkGreen
        Me.Label13.Location = New System.Drawing.Point(40, 20)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(305, 25)
        Me.Label13.TabIndex = 2183
        Me.Label13.Text = "우리반 녹색봉사 활동 스케줄(3-1)"
        '
        'Fp_A01
        '
        Me.Fp_A01.AccessibleDescription = "Fp_A01, Sheet1, Row 0, Column 0, "
        Me.Fp_A01.AllowDrop = True
        Me.Fp_A01.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Fp_A01.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Fp_A01.EditModeReplace = True
        Me.Fp_A01.FocusRenderer = FlatFocusIndicatorRenderer1
        Me.Fp_A01.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.Fp_A01.HorizontalScrollBar.Name = ""
        FlatScrollBarRenderer1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Fp_A01.HorizontalScrollBar.Renderer = FlatScrollBarRenderer1
        Me.Fp_A01.HorizontalScrollBar.TabIndex = 486
        Me.Fp_A01.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.Fp_A01.Location = New System.Drawing.Point(45, 102)
        Me.Fp_A01.Name = "Fp_A01"
        Me.Fp_A01.PaintSelectionHeader = False
        Me.Fp_A01.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.Sheet_A01})
        Me.Fp_A01.Size = New System.Drawing.Size(574, 202)
        Me.Fp_A01.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Office2013
        Me.Fp_A01.TabIndex = 2033
        Me.Fp_A01.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.Fp_A01.VerticalScrollBar.Name = ""
        FlatScrollBarRenderer2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Fp_A01.VerticalScrollBar.Renderer = FlatScrollBarRenderer2
        Me.Fp_A01.VerticalScrollBar.TabIndex = 487
        Me.Fp_A01.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'Sheet_A01
        '
        Me.Sheet_A01.Reset()
        Me.Sheet_A01.SheetName = "Sheet1"
        Me.Sheet_A01.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.Sheet_A01.ColumnCount = 10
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
        Me.Sheet_A01.ColumnHeader.Rows.Get(0).Height = 57.0!
        Me.Sheet_A01.Columns.Default.Resizable = False
        Me.Sheet_A01.Columns.Get(9).Resizable = True
        Me.Sheet_A01.Columns.Get(9).Width = 0.0!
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
        Me.Sheet_A01.RowHeader.Columns.Get(0).Width = 157.0!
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
        'Button_A03
        '
        Me.Button_A03.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_A03.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button_A03.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_A03.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_A03.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_A03.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button_A03.FlatAppearance.BorderSize = 0
        Me.Button_A03.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_A03.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_A03.ForeColor = System.Drawing.Color.White
        Me.Button_A03.Location = New System.Drawing.Point(629, 342)
        Me.Button_A03.Name = "Button_A03"
        Me.Button_A03.Size = New System.Drawing.Size(200, 27)
        Me.Button_A03.TabIndex = 2
        Me.Button_A03.Text = "스케줄 저장하기"
        Me.Button_A03.UseVisualStyleBackColor = False
        '
        'Label_A01
        '
        Me.Label_A01.AutoSize = True
        Me.Label_A01.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_A01.ForeColor = System.Drawing.Color.DimGray
        Me.Label_A01.Location = New System.Drawing.Point(40, 63)
        Me.Label_A01.Name = "Label_A01"
        Me.Label_A01.Size = New System.Drawing.Size(60, 17)
        Me.Label_A01.TabIndex = 2041
        Me.Label_A01.Text = "봉사기간"
        '
        'Date_A01
        '
        Me.Date_A01.CalendarFont = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Date_A01.CalendarForeColor = System.Drawing.Color.Black
        Me.Date_A01.CalendarMonthBackground = System.Drawing.Color.White
        Me.Date_A01.CustomFormat = "yyyy년 MM월 dd일 (ddd)"
        Me.Date_A01.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Date_A01.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Date_A01.Location = New System.Drawing.Point(110, 60)
        Me.Date_A01.Name = "Date_A01"
        Me.Date_A01.RightToLeftLayout = True
        Me.Date_A01.Size = New System.Drawing.Size(240, 27)
        Me.Date_A01.TabIndex = 2042
        '
        'Label_A02
        '
        Me.Label_A02.AutoSize = True
        Me.Label_A02.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_A02.ForeColor = System.Drawing.Color.Black
        Me.Label_A02.Location = New System.Drawing.Point(361, 64)
        Me.Label_A02.Name = "Label_A02"
        Me.Label_A02.Size = New System.Drawing.Size(22, 21)
        Me.Label_A02.TabIndex = 2043
        Me.Label_A02.Text = "~"
        '
        'Date_A02
        '
        Me.Date_A02.CalendarFont = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Date_A02.CalendarForeColor = System.Drawing.Color.Black
        Me.Date_A02.CalendarMonthBackground = System.Drawing.Color.White
        Me.Date_A02.CustomFormat = "yyyy년 MM월 dd일 (ddd)"
        Me.Date_A02.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Date_A02.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Date_A02.Location = New System.Drawing.Point(389, 60)
        Me.Date_A02.Name = "Date_A02"
        Me.Date_A02.RightToLeftLayout = True
        Me.Date_A02.Size = New System.Drawing.Size(240, 27)
        Me.Date_A02.TabIndex = 2044
        '
        'Check_A01
        '
        Me.Check_A01.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Check_A01.AutoSize = True
        Me.Check_A01.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Check_A01.ForeColor = System.Drawing.Color.Black
        Me.Check_A01.Location = New System.Drawing.Point(756, 81)
        Me.Check_A01.Name = "Check_A01"
        Me.Check_A01.Size = New System.Drawing.Size(351, 21)
        Me.Check_A01.TabIndex = 2053
        Me.Check_A01.Text = "체크후 봉사제외 날짜를 마우스로 클릭하여 조정하세요"
        Me.Check_A01.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.DimGray
        Me.Label6.Location = New System.Drawing.Point(859, 58)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(91, 17)
        Me.Label6.TabIndex = 2132
        Me.Label6.Text = "봉사제외 날짜"
        '
        '주말
        '
        Me.주말.AutoSize = True
        Me.주말.Checked = True
        Me.주말.CheckState = System.Windows.Forms.CheckState.Checked
        Me.주말.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.주말.ForeColor = System.Drawing.Color.Black
        Me.주말.Location = New System.Drawing.Point(862, 29)
        Me.주말.Name = "주말"
        Me.주말.Size = New System.Drawing.Size(137, 24)
        Me.주말.TabIndex = 2138
        Me.주말.Text = "주말(토,일) 제외"
        Me.주말.UseVisualStyleBackColor = True
        '
        'Time_A03
        '
        Me.Time_A03.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Time_A03.CalendarFont = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Time_A03.CalendarForeColor = System.Drawing.Color.DarkOliveGreen
        Me.Time_A03.CalendarMonthBackground = System.Drawing.Color.Transparent
        Me.Time_A03.CalendarTitleForeColor = System.Drawing.Color.DarkCyan
        Me.Time_A03.CustomFormat = "M월 d일 (ddd) HH시"
        Me.Time_A03.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Time_A03.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Time_A03.Location = New System.Drawing.Point(289, 337)
        Me.Time_A03.Name = "Time_A03"
        Me.Time_A03.Size = New System.Drawing.Size(240, 27)
        Me.Time_A03.TabIndex = 2135
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Black
        Me.Label16.Location = New System.Drawing.Point(364, 340)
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
        Me.Time_A031.CustomFormat = "M월 d일 (ddd) HH시"
        Me.Time_A031.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Time_A031.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Time_A031.Location = New System.Drawing.Point(7, 334)
        Me.Time_A031.Name = "Time_A031"
        Me.Time_A031.Size = New System.Drawing.Size(241, 27)
        Me.Time_A031.TabIndex = 2142
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.DimGray
        Me.Label14.Location = New System.Drawing.Point(45, 340)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(60, 17)
        Me.Label14.TabIndex = 2136
        Me.Label14.Text = "회신기한"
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
        Me.Button_A02.Location = New System.Drawing.Point(649, 173)
        Me.Button_A02.Name = "Button_A02"
        Me.Button_A02.Size = New System.Drawing.Size(389, 30)
        Me.Button_A02.TabIndex = 180
        Me.Button_A02.Text = "조회"
        Me.Button_A02.UseVisualStyleBackColor = False
        Me.Button_A02.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(647, 344)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 17)
        Me.Label2.TabIndex = 2062
        Me.Label2.Text = "(선착순)"
        Me.Label2.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.LemonChiffon
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label17)
        Me.Panel1.Controls.Add(Me.Text_placeName4)
        Me.Panel1.Controls.Add(Me.Label_A03)
        Me.Panel1.Controls.Add(Me.Label_A05)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Time_A01)
        Me.Panel1.Controls.Add(Me.Label_A06)
        Me.Panel1.Controls.Add(Me.Time_A02)
        Me.Panel1.Controls.Add(Me.Button_A01)
        Me.Panel1.Controls.Add(Me.Combo_menCnt8)
        Me.Panel1.Controls.Add(Me.신청타이틀)
        Me.Panel1.Controls.Add(Me.Text_placeName8)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Combo_menCnt7)
        Me.Panel1.Controls.Add(Me.Button5)
        Me.Panel1.Controls.Add(Me.Text_placeName7)
        Me.Panel1.Controls.Add(Me.Button3)
        Me.Panel1.Controls.Add(Me.Combo_menCnt6)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Combo_menCnt5)
        Me.Panel1.Controls.Add(Me.Combo_menCnt2)
        Me.Panel1.Controls.Add(Me.Combo_menCnt3)
        Me.Panel1.Controls.Add(Me.Label18)
        Me.Panel1.Controls.Add(Me.Combo_menCnt4)
        Me.Panel1.Controls.Add(Me.Combo_menCnt1)
        Me.Panel1.Controls.Add(Me.Button14)
        Me.Panel1.Controls.Add(Me.Button13)
        Me.Panel1.Controls.Add(Me.Text_placeName6)
        Me.Panel1.Controls.Add(Me.Text_placeName1)
        Me.Panel1.Controls.Add(Me.Text_placeName5)
        Me.Panel1.Controls.Add(Me.Text_placeName2)
        Me.Panel1.Controls.Add(Me.Text_placeName3)
        Me.Panel1.Location = New System.Drawing.Point(12, 13)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(902, 254)
        Me.Panel1.TabIndex = 2184
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.DarkGreen
        Me.Label17.Location = New System.Drawing.Point(639, 32)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(215, 17)
        Me.Label17.TabIndex = 2182
        Me.Label17.Text = "저장일시: 2021-05-05  ( ID: 5-1 )"
        '
        'Text_placeName4
        '
        Me.Text_placeName4.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Text_placeName4.Location = New System.Drawing.Point(426, 135)
        Me.Text_placeName4.Name = "Text_placeName4"
        Me.Text_placeName4.Size = New System.Drawing.Size(103, 27)
        Me.Text_placeName4.TabIndex = 2163
        Me.Text_placeName4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_A03
        '
        Me.Label_A03.AutoSize = True
        Me.Label_A03.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_A03.ForeColor = System.Drawing.Color.DimGray
        Me.Label_A03.Location = New System.Drawing.Point(25, 139)
        Me.Label_A03.Name = "Label_A03"
        Me.Label_A03.Size = New System.Drawing.Size(65, 17)
        Me.Label_A03.TabIndex = 2045
        Me.Label_A03.Text = "봉사 장소"
        '
        'Label_A05
        '
        Me.Label_A05.AutoSize = True
        Me.Label_A05.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_A05.ForeColor = System.Drawing.Color.DimGray
        Me.Label_A05.Location = New System.Drawing.Point(25, 98)
        Me.Label_A05.Name = "Label_A05"
        Me.Label_A05.Size = New System.Drawing.Size(65, 17)
        Me.Label_A05.TabIndex = 2048
        Me.Label_A05.Text = "봉사 시간"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("맑은 고딕", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.DarkGreen
        Me.Label5.Location = New System.Drawing.Point(27, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(358, 25)
        Me.Label5.TabIndex = 2181
        Me.Label5.Text = "우리학교 녹색봉사 활동 계획 (학교공통)"
        '
        'Time_A01
        '
        Me.Time_A01.CalendarForeColor = System.Drawing.Color.Black
        Me.Time_A01.CalendarMonthBackground = System.Drawing.Color.White
        Me.Time_A01.CustomFormat = "HH시 mm분"
        Me.Time_A01.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Time_A01.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Time_A01.Location = New System.Drawing.Point(99, 94)
        Me.Time_A01.Name = "Time_A01"
        Me.Time_A01.RightToLeftLayout = True
        Me.Time_A01.ShowUpDown = True
        Me.Time_A01.Size = New System.Drawing.Size(110, 27)
        Me.Time_A01.TabIndex = 2049
        Me.Time_A01.Value = New Date(2020, 7, 4, 8, 0, 0, 0)
        '
        'Label_A06
        '
        Me.Label_A06.AutoSize = True
        Me.Label_A06.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_A06.ForeColor = System.Drawing.Color.Black
        Me.Label_A06.Location = New System.Drawing.Point(215, 99)
        Me.Label_A06.Name = "Label_A06"
        Me.Label_A06.Size = New System.Drawing.Size(22, 21)
        Me.Label_A06.TabIndex = 2050
        Me.Label_A06.Text = "~"
        '
        'Time_A02
        '
        Me.Time_A02.CalendarForeColor = System.Drawing.Color.Black
        Me.Time_A02.CalendarMonthBackground = System.Drawing.Color.White
        Me.Time_A02.CustomFormat = "HH시 mm분"
        Me.Time_A02.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Time_A02.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Time_A02.Location = New System.Drawing.Point(240, 94)
        Me.Time_A02.Name = "Time_A02"
        Me.Time_A02.RightToLeftLayout = True
        Me.Time_A02.ShowUpDown = True
        Me.Time_A02.Size = New System.Drawing.Size(108, 27)
        Me.Time_A02.TabIndex = 2051
        Me.Time_A02.Value = New Date(2020, 7, 4, 9, 0, 0, 0)
        '
        'Button_A01
        '
        Me.Button_A01.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button_A01.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_A01.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_A01.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_A01.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button_A01.FlatAppearance.BorderSize = 0
        Me.Button_A01.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_A01.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_A01.ForeColor = System.Drawing.Color.White
        Me.Button_A01.Location = New System.Drawing.Point(758, 213)
        Me.Button_A01.Name = "Button_A01"
        Me.Button_A01.Size = New System.Drawing.Size(207, 27)
        Me.Button_A01.TabIndex = 2052
        Me.Button_A01.Text = " 녹색(교통) 스케줄 설정하기"
        Me.Button_A01.UseVisualStyleBackColor = False
        '
        'Combo_menCnt8
        '
        Me.Combo_menCnt8.BackColor = System.Drawing.Color.White
        Me.Combo_menCnt8.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Combo_menCnt8.ForeColor = System.Drawing.Color.Black
        Me.Combo_menCnt8.FormattingEnabled = True
        Me.Combo_menCnt8.Items.AddRange(New Object() {"1명", "2명", "3명", "4명"})
        Me.Combo_menCnt8.Location = New System.Drawing.Point(907, 169)
        Me.Combo_menCnt8.Name = "Combo_menCnt8"
        Me.Combo_menCnt8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo_menCnt8.Size = New System.Drawing.Size(58, 23)
        Me.Combo_menCnt8.TabIndex = 2177
        Me.Combo_menCnt8.Text = "1명"
        Me.Combo_menCnt8.Visible = False
        '
        '신청타이틀
        '
        Me.신청타이틀.BackColor = System.Drawing.Color.White
        Me.신청타이틀.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.신청타이틀.ForeColor = System.Drawing.Color.Black
        Me.신청타이틀.FormattingEnabled = True
        Me.신청타이틀.Items.AddRange(New Object() {"10", "15", "20", "25", "30"})
        Me.신청타이틀.Location = New System.Drawing.Point(99, 56)
        Me.신청타이틀.Name = "신청타이틀"
        Me.신청타이틀.Size = New System.Drawing.Size(519, 28)
        Me.신청타이틀.TabIndex = 2058
        '
        'Text_placeName8
        '
        Me.Text_placeName8.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Text_placeName8.Location = New System.Drawing.Point(862, 135)
        Me.Text_placeName8.Name = "Text_placeName8"
        Me.Text_placeName8.Size = New System.Drawing.Size(103, 27)
        Me.Text_placeName8.TabIndex = 2176
        Me.Text_placeName8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Text_placeName8.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.DimGray
        Me.Label4.Location = New System.Drawing.Point(28, 65)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 17)
        Me.Label4.TabIndex = 2059
        Me.Label4.Text = "제      목"
        '
        'Combo_menCnt7
        '
        Me.Combo_menCnt7.BackColor = System.Drawing.Color.White
        Me.Combo_menCnt7.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Combo_menCnt7.ForeColor = System.Drawing.Color.Black
        Me.Combo_menCnt7.FormattingEnabled = True
        Me.Combo_menCnt7.Items.AddRange(New Object() {"1명", "2명", "3명", "4명"})
        Me.Combo_menCnt7.Location = New System.Drawing.Point(798, 169)
        Me.Combo_menCnt7.Name = "Combo_menCnt7"
        Me.Combo_menCnt7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo_menCnt7.Size = New System.Drawing.Size(58, 23)
        Me.Combo_menCnt7.TabIndex = 2175
        Me.Combo_menCnt7.Text = "1명"
        Me.Combo_menCnt7.Visible = False
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button5.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button5.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button5.FlatAppearance.BorderSize = 0
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button5.ForeColor = System.Drawing.Color.White
        Me.Button5.Location = New System.Drawing.Point(752, 58)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(103, 25)
        Me.Button5.TabIndex = 2061
        Me.Button5.Text = "스케줄 삭제"
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Text_placeName7
        '
        Me.Text_placeName7.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Text_placeName7.Location = New System.Drawing.Point(753, 135)
        Me.Text_placeName7.Name = "Text_placeName7"
        Me.Text_placeName7.Size = New System.Drawing.Size(103, 27)
        Me.Text_placeName7.TabIndex = 2174
        Me.Text_placeName7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Text_placeName7.Visible = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button3.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button3.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button3.FlatAppearance.BorderSize = 0
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Location = New System.Drawing.Point(636, 58)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(103, 25)
        Me.Button3.TabIndex = 2130
        Me.Button3.Text = "새 스케줄"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Combo_menCnt6
        '
        Me.Combo_menCnt6.BackColor = System.Drawing.Color.White
        Me.Combo_menCnt6.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Combo_menCnt6.ForeColor = System.Drawing.Color.Black
        Me.Combo_menCnt6.FormattingEnabled = True
        Me.Combo_menCnt6.Items.AddRange(New Object() {"1명", "2명", "3명", "4명"})
        Me.Combo_menCnt6.Location = New System.Drawing.Point(689, 169)
        Me.Combo_menCnt6.Name = "Combo_menCnt6"
        Me.Combo_menCnt6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo_menCnt6.Size = New System.Drawing.Size(58, 23)
        Me.Combo_menCnt6.TabIndex = 2172
        Me.Combo_menCnt6.Text = "1명"
        Me.Combo_menCnt6.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.DarkGreen
        Me.Label3.Location = New System.Drawing.Point(282, 216)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(13, 15)
        Me.Label3.TabIndex = 2131
        Me.Label3.Text = ".."
        Me.Label3.Visible = False
        '
        'Combo_menCnt5
        '
        Me.Combo_menCnt5.BackColor = System.Drawing.Color.White
        Me.Combo_menCnt5.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Combo_menCnt5.ForeColor = System.Drawing.Color.Black
        Me.Combo_menCnt5.FormattingEnabled = True
        Me.Combo_menCnt5.Items.AddRange(New Object() {"1명", "2명", "3명", "4명"})
        Me.Combo_menCnt5.Location = New System.Drawing.Point(580, 170)
        Me.Combo_menCnt5.Name = "Combo_menCnt5"
        Me.Combo_menCnt5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo_menCnt5.Size = New System.Drawing.Size(58, 23)
        Me.Combo_menCnt5.TabIndex = 2171
        Me.Combo_menCnt5.Text = "1명"
        Me.Combo_menCnt5.Visible = False
        '
        'Combo_menCnt2
        '
        Me.Combo_menCnt2.BackColor = System.Drawing.Color.White
        Me.Combo_menCnt2.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Combo_menCnt2.ForeColor = System.Drawing.Color.Black
        Me.Combo_menCnt2.FormattingEnabled = True
        Me.Combo_menCnt2.Items.AddRange(New Object() {"1명", "2명", "3명", "4명"})
        Me.Combo_menCnt2.Location = New System.Drawing.Point(253, 169)
        Me.Combo_menCnt2.Name = "Combo_menCnt2"
        Me.Combo_menCnt2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo_menCnt2.Size = New System.Drawing.Size(58, 23)
        Me.Combo_menCnt2.TabIndex = 2170
        Me.Combo_menCnt2.Text = "1명"
        '
        'Combo_menCnt3
        '
        Me.Combo_menCnt3.BackColor = System.Drawing.Color.White
        Me.Combo_menCnt3.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Combo_menCnt3.ForeColor = System.Drawing.Color.Black
        Me.Combo_menCnt3.FormattingEnabled = True
        Me.Combo_menCnt3.Items.AddRange(New Object() {"1명", "2명", "3명", "4명"})
        Me.Combo_menCnt3.Location = New System.Drawing.Point(362, 169)
        Me.Combo_menCnt3.Name = "Combo_menCnt3"
        Me.Combo_menCnt3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo_menCnt3.Size = New System.Drawing.Size(58, 23)
        Me.Combo_menCnt3.TabIndex = 2169
        Me.Combo_menCnt3.Text = "1명"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.DimGray
        Me.Label18.Location = New System.Drawing.Point(33, 156)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(57, 17)
        Me.Label18.TabIndex = 2139
        Me.Label18.Text = "(인원수)"
        '
        'Combo_menCnt4
        '
        Me.Combo_menCnt4.BackColor = System.Drawing.Color.White
        Me.Combo_menCnt4.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Combo_menCnt4.ForeColor = System.Drawing.Color.Black
        Me.Combo_menCnt4.FormattingEnabled = True
        Me.Combo_menCnt4.Items.AddRange(New Object() {"1명", "2명", "3명", "4명"})
        Me.Combo_menCnt4.Location = New System.Drawing.Point(471, 169)
        Me.Combo_menCnt4.Name = "Combo_menCnt4"
        Me.Combo_menCnt4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo_menCnt4.Size = New System.Drawing.Size(58, 23)
        Me.Combo_menCnt4.TabIndex = 2168
        Me.Combo_menCnt4.Text = "1명"
        '
        'Combo_menCnt1
        '
        Me.Combo_menCnt1.BackColor = System.Drawing.Color.White
        Me.Combo_menCnt1.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Combo_menCnt1.ForeColor = System.Drawing.Color.Black
        Me.Combo_menCnt1.Items.AddRange(New Object() {"1명", "2명", "3명", "4명"})
        Me.Combo_menCnt1.Location = New System.Drawing.Point(144, 169)
        Me.Combo_menCnt1.Name = "Combo_menCnt1"
        Me.Combo_menCnt1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo_menCnt1.Size = New System.Drawing.Size(58, 23)
        Me.Combo_menCnt1.TabIndex = 2167
        Me.Combo_menCnt1.Text = "1명"
        '
        'Button14
        '
        Me.Button14.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button14.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button14.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button14.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button14.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button14.FlatAppearance.BorderSize = 0
        Me.Button14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button14.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button14.ForeColor = System.Drawing.Color.White
        Me.Button14.Location = New System.Drawing.Point(476, 97)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(104, 25)
        Me.Button14.TabIndex = 2166
        Me.Button14.Text = "-장소제거"
        Me.Button14.UseVisualStyleBackColor = False
        '
        'Button13
        '
        Me.Button13.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button13.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button13.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button13.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button13.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button13.FlatAppearance.BorderSize = 0
        Me.Button13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button13.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button13.ForeColor = System.Drawing.Color.White
        Me.Button13.Location = New System.Drawing.Point(368, 97)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(104, 25)
        Me.Button13.TabIndex = 2151
        Me.Button13.Text = "+장소추가"
        Me.Button13.UseVisualStyleBackColor = False
        '
        'Text_placeName6
        '
        Me.Text_placeName6.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Text_placeName6.Location = New System.Drawing.Point(644, 135)
        Me.Text_placeName6.Name = "Text_placeName6"
        Me.Text_placeName6.Size = New System.Drawing.Size(103, 27)
        Me.Text_placeName6.TabIndex = 2165
        Me.Text_placeName6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Text_placeName6.Visible = False
        '
        'Text_placeName1
        '
        Me.Text_placeName1.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Text_placeName1.Location = New System.Drawing.Point(99, 135)
        Me.Text_placeName1.Name = "Text_placeName1"
        Me.Text_placeName1.Size = New System.Drawing.Size(103, 27)
        Me.Text_placeName1.TabIndex = 2160
        Me.Text_placeName1.Text = "정문앞"
        Me.Text_placeName1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_placeName5
        '
        Me.Text_placeName5.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Text_placeName5.Location = New System.Drawing.Point(535, 135)
        Me.Text_placeName5.Name = "Text_placeName5"
        Me.Text_placeName5.Size = New System.Drawing.Size(103, 27)
        Me.Text_placeName5.TabIndex = 2164
        Me.Text_placeName5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Text_placeName5.Visible = False
        '
        'Text_placeName2
        '
        Me.Text_placeName2.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Text_placeName2.Location = New System.Drawing.Point(208, 135)
        Me.Text_placeName2.Name = "Text_placeName2"
        Me.Text_placeName2.Size = New System.Drawing.Size(103, 27)
        Me.Text_placeName2.TabIndex = 2161
        Me.Text_placeName2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text_placeName3
        '
        Me.Text_placeName3.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Text_placeName3.Location = New System.Drawing.Point(317, 135)
        Me.Text_placeName3.Name = "Text_placeName3"
        Me.Text_placeName3.Size = New System.Drawing.Size(103, 27)
        Me.Text_placeName3.TabIndex = 2162
        Me.Text_placeName3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Checked = True
        Me.CheckBox5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox5.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.CheckBox5.ForeColor = System.Drawing.Color.Black
        Me.CheckBox5.Location = New System.Drawing.Point(913, 332)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(123, 24)
        Me.CheckBox5.TabIndex = 2182
        Me.CheckBox5.Text = "학부모 연락처"
        Me.CheckBox5.UseVisualStyleBackColor = True
        Me.CheckBox5.Visible = False
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.CheckBox4.ForeColor = System.Drawing.Color.Black
        Me.CheckBox4.Location = New System.Drawing.Point(841, 371)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(73, 24)
        Me.CheckBox4.TabIndex = 2180
        Me.CheckBox4.Text = "전교생"
        Me.CheckBox4.UseVisualStyleBackColor = True
        Me.CheckBox4.Visible = False
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Checked = True
        Me.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox2.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.CheckBox2.ForeColor = System.Drawing.Color.Black
        Me.CheckBox2.Location = New System.Drawing.Point(844, 341)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(73, 24)
        Me.CheckBox2.TabIndex = 2179
        Me.CheckBox2.Text = "우리반"
        Me.CheckBox2.UseVisualStyleBackColor = True
        Me.CheckBox2.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.DimGray
        Me.Label1.Location = New System.Drawing.Point(958, 312)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 17)
        Me.Label1.TabIndex = 2178
        Me.Label1.Text = "연락처 회신"
        Me.Label1.Visible = False
        '
        'Html1
        '
        Me.Html1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Html1.InnerText = Nothing
        Me.Html1.Location = New System.Drawing.Point(974, 430)
        Me.Html1.Name = "Html1"
        Me.Html1.Size = New System.Drawing.Size(51, 30)
        Me.Html1.TabIndex = 2173
        Me.Html1.Visible = False
        '
        'ComboBox1
        '
        Me.ComboBox1.BackColor = System.Drawing.Color.Honeydew
        Me.ComboBox1.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.ComboBox1.ForeColor = System.Drawing.Color.Black
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"1명", "2명", "3명", "4명"})
        Me.ComboBox1.Location = New System.Drawing.Point(914, 425)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(122, 29)
        Me.ComboBox1.TabIndex = 2152
        Me.ComboBox1.Text = "2명"
        Me.ComboBox1.Visible = False
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Checked = True
        Me.CheckBox3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox3.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.CheckBox3.ForeColor = System.Drawing.Color.Black
        Me.CheckBox3.Location = New System.Drawing.Point(938, 352)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(88, 24)
        Me.CheckBox3.TabIndex = 2144
        Me.CheckBox3.Text = "학부모명"
        Me.CheckBox3.UseVisualStyleBackColor = True
        Me.CheckBox3.Visible = False
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Location = New System.Drawing.Point(932, 462)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(100, 28)
        Me.RichTextBox1.TabIndex = 2137
        Me.RichTextBox1.Text = ""
        Me.RichTextBox1.Visible = False
        '
        'xKEY
        '
        Me.xKEY.BackColor = System.Drawing.Color.White
        Me.xKEY.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.xKEY.ForeColor = System.Drawing.Color.Black
        Me.xKEY.FormattingEnabled = True
        Me.xKEY.Items.AddRange(New Object() {"10", "15", "20", "25", "30"})
        Me.xKEY.Location = New System.Drawing.Point(885, 513)
        Me.xKEY.Name = "xKEY"
        Me.xKEY.Size = New System.Drawing.Size(167, 25)
        Me.xKEY.TabIndex = 2134
        Me.xKEY.Visible = False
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
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.CheckBox1.ForeColor = System.Drawing.Color.Black
        Me.CheckBox1.Location = New System.Drawing.Point(924, 395)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(103, 24)
        Me.CheckBox1.TabIndex = 2125
        Me.CheckBox1.Text = "선착순마감"
        Me.CheckBox1.UseVisualStyleBackColor = True
        Me.CheckBox1.Visible = False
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
        'Label_A04
        '
        Me.Label_A04.AutoSize = True
        Me.Label_A04.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_A04.ForeColor = System.Drawing.Color.Black
        Me.Label_A04.Location = New System.Drawing.Point(923, 371)
        Me.Label_A04.Name = "Label_A04"
        Me.Label_A04.Size = New System.Drawing.Size(26, 21)
        Me.Label_A04.TabIndex = 2047
        Me.Label_A04.Text = "분"
        Me.Label_A04.Visible = False
        '
        'Panel_03
        '
        Me.Panel_03.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_03.BackColor = System.Drawing.Color.LightYellow
        Me.Panel_03.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Panel_03.Controls.Add(Me.Button16)
        Me.Panel_03.Controls.Add(Me.Button15)
        Me.Panel_03.Controls.Add(Me.Web)
        Me.Panel_03.Controls.Add(Me.Button11)
        Me.Panel_03.Controls.Add(Me.Label15)
        Me.Panel_03.Controls.Add(Me.Button10)
        Me.Panel_03.Controls.Add(Me.Label_C01)
        Me.Panel_03.Controls.Add(Me.Button_C01)
        Me.Panel_03.Controls.Add(Me.Fp_C01)
        Me.Panel_03.Location = New System.Drawing.Point(0, 76)
        Me.Panel_03.Name = "Panel_03"
        Me.Panel_03.Size = New System.Drawing.Size(1058, 709)
        Me.Panel_03.TabIndex = 108
        '
        'Button16
        '
        Me.Button16.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button16.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button16.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button16.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button16.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button16.FlatAppearance.BorderSize = 0
        Me.Button16.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button16.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button16.ForeColor = System.Drawing.Color.White
        Me.Button16.Location = New System.Drawing.Point(669, 136)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(158, 30)
        Me.Button16.TabIndex = 2142
        Me.Button16.Text = "개별 쪽지 미리보기"
        Me.Button16.UseVisualStyleBackColor = False
        '
        'Button15
        '
        Me.Button15.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button15.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button15.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button15.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button15.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button15.FlatAppearance.BorderSize = 0
        Me.Button15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button15.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button15.ForeColor = System.Drawing.Color.White
        Me.Button15.Location = New System.Drawing.Point(302, 136)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(192, 30)
        Me.Button15.TabIndex = 2141
        Me.Button15.Text = "전교생 녹색 봉사일정 조회"
        Me.Button15.UseVisualStyleBackColor = False
        Me.Button15.Visible = False
        '
        'Web
        '
        Me.Web.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Web.Location = New System.Drawing.Point(12, 173)
        Me.Web.MinimumSize = New System.Drawing.Size(20, 20)
        Me.Web.Name = "Web"
        Me.Web.Size = New System.Drawing.Size(1033, 536)
        Me.Web.TabIndex = 2140
        Me.Web.Visible = False
        '
        'Button11
        '
        Me.Button11.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button11.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button11.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button11.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button11.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button11.FlatAppearance.BorderSize = 0
        Me.Button11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button11.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button11.ForeColor = System.Drawing.Color.White
        Me.Button11.Location = New System.Drawing.Point(833, 137)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(215, 30)
        Me.Button11.TabIndex = 2139
        Me.Button11.Text = "녹색봉사 계획 개별 쪽지 보내기"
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
        Me.Button10.Location = New System.Drawing.Point(998, 13)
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
        Me.Button_C01.Location = New System.Drawing.Point(959, 86)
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
        Me.Fp_C01.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Fp_C01.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Fp_C01.EditModeReplace = True
        Me.Fp_C01.FocusRenderer = FlatFocusIndicatorRenderer1
        Me.Fp_C01.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.Fp_C01.HorizontalScrollBar.Name = ""
        FlatScrollBarRenderer3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Fp_C01.HorizontalScrollBar.Renderer = FlatScrollBarRenderer3
        Me.Fp_C01.HorizontalScrollBar.TabIndex = 522
        Me.Fp_C01.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.Fp_C01.Location = New System.Drawing.Point(10, 173)
        Me.Fp_C01.Name = "Fp_C01"
        Me.Fp_C01.PaintSelectionHeader = False
        Me.Fp_C01.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.Sheet_C01})
        Me.Fp_C01.Size = New System.Drawing.Size(1038, 525)
        Me.Fp_C01.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Office2013
        Me.Fp_C01.TabIndex = 2061
        Me.Fp_C01.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.Fp_C01.VerticalScrollBar.Name = ""
        FlatScrollBarRenderer4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Fp_C01.VerticalScrollBar.Renderer = FlatScrollBarRenderer4
        Me.Fp_C01.VerticalScrollBar.TabIndex = 523
        Me.Fp_C01.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'Sheet_C01
        '
        Me.Sheet_C01.Reset()
        Me.Sheet_C01.SheetName = "Sheet1"
        Me.Sheet_C01.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.Sheet_C01.ColumnCount = 10
        Me.Sheet_C01.RowCount = 1
        TextCellType13.AllowEditorVerticalAlign = True
        TextCellType13.Multiline = True
        TextCellType13.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 0).CellType = TextCellType13
        Me.Sheet_C01.Cells.Get(0, 0).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        TextCellType14.AllowEditorVerticalAlign = True
        TextCellType14.Multiline = True
        TextCellType14.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 1).CellType = TextCellType14
        Me.Sheet_C01.Cells.Get(0, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        TextCellType15.AllowEditorVerticalAlign = True
        TextCellType15.Multiline = True
        TextCellType15.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 2).CellType = TextCellType15
        Me.Sheet_C01.Cells.Get(0, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        TextCellType16.AllowEditorVerticalAlign = True
        TextCellType16.Multiline = True
        TextCellType16.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 3).CellType = TextCellType16
        Me.Sheet_C01.Cells.Get(0, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        TextCellType17.AllowEditorVerticalAlign = True
        TextCellType17.Multiline = True
        TextCellType17.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 4).CellType = TextCellType17
        Me.Sheet_C01.Cells.Get(0, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        TextCellType18.AllowEditorVerticalAlign = True
        TextCellType18.Multiline = True
        TextCellType18.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 5).CellType = TextCellType18
        Me.Sheet_C01.Cells.Get(0, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        TextCellType19.AllowEditorVerticalAlign = True
        TextCellType19.Multiline = True
        TextCellType19.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 6).CellType = TextCellType19
        Me.Sheet_C01.Cells.Get(0, 6).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        TextCellType20.AllowEditorVerticalAlign = True
        TextCellType20.Multiline = True
        TextCellType20.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 7).CellType = TextCellType20
        Me.Sheet_C01.Cells.Get(0, 7).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        TextCellType21.AllowEditorVerticalAlign = True
        TextCellType21.Multiline = True
        TextCellType21.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 8).CellType = TextCellType21
        Me.Sheet_C01.Cells.Get(0, 8).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        TextCellType22.AllowEditorVerticalAlign = True
        TextCellType22.Multiline = True
        TextCellType22.WordWrap = True
        Me.Sheet_C01.Cells.Get(0, 9).CellType = TextCellType22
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
        TextCellType23.AllowEditorVerticalAlign = True
        TextCellType23.Multiline = True
        TextCellType23.WordWrap = True
        Me.Sheet_C01.Columns.Get(0).CellType = TextCellType23
        Me.Sheet_C01.Columns.Get(0).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        TextCellType24.AllowEditorVerticalAlign = True
        TextCellType24.Multiline = True
        TextCellType24.WordWrap = True
        Me.Sheet_C01.Columns.Get(1).CellType = TextCellType24
        Me.Sheet_C01.Columns.Get(1).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        TextCellType25.AllowEditorVerticalAlign = True
        TextCellType25.Multiline = True
        TextCellType25.WordWrap = True
        Me.Sheet_C01.Columns.Get(2).CellType = TextCellType25
        Me.Sheet_C01.Columns.Get(2).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        TextCellType26.AllowEditorVerticalAlign = True
        TextCellType26.Multiline = True
        TextCellType26.WordWrap = True
        Me.Sheet_C01.Columns.Get(3).CellType = TextCellType26
        Me.Sheet_C01.Columns.Get(3).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        TextCellType27.AllowEditorVerticalAlign = True
        TextCellType27.Multiline = True
        TextCellType27.WordWrap = True
        Me.Sheet_C01.Columns.Get(4).CellType = TextCellType27
        Me.Sheet_C01.Columns.Get(4).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        TextCellType28.AllowEditorVerticalAlign = True
        TextCellType28.Multiline = True
        TextCellType28.WordWrap = True
        Me.Sheet_C01.Columns.Get(5).CellType = TextCellType28
        Me.Sheet_C01.Columns.Get(5).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        TextCellType29.AllowEditorVerticalAlign = True
        TextCellType29.Multiline = True
        TextCellType29.WordWrap = True
        Me.Sheet_C01.Columns.Get(6).CellType = TextCellType29
        Me.Sheet_C01.Columns.Get(6).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        TextCellType30.AllowEditorVerticalAlign = True
        TextCellType30.Multiline = True
        TextCellType30.WordWrap = True
        Me.Sheet_C01.Columns.Get(7).CellType = TextCellType30
        Me.Sheet_C01.Columns.Get(7).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        TextCellType31.AllowEditorVerticalAlign = True
        TextCellType31.Multiline = True
        TextCellType31.WordWrap = True
        Me.Sheet_C01.Columns.Get(8).CellType = TextCellType31
        Me.Sheet_C01.Columns.Get(8).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        TextCellType32.AllowEditorVerticalAlign = True
        TextCellType32.Multiline = True
        TextCellType32.WordWrap = True
        Me.Sheet_C01.Columns.Get(9).CellType = TextCellType32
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
        TextCellType33.AllowEditorVerticalAlign = True
        TextCellType33.Multiline = True
        TextCellType33.WordWrap = True
        Me.Sheet_C01.Rows.Get(0).CellType = TextCellType33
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
        Me.Panel_04.BackColor = System.Drawing.Color.LightYellow
        Me.Panel_04.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Panel_04.Controls.Add(Me.Label11)
        Me.Panel_04.Controls.Add(Me.Label12)
        Me.Panel_04.Controls.Add(Me.Button1)
        Me.Panel_04.Controls.Add(Me.FpSpread1)
        Me.Panel_04.Location = New System.Drawing.Point(0, 76)
        Me.Panel_04.Name = "Panel_04"
        Me.Panel_04.Size = New System.Drawing.Size(1058, 709)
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
        Me.FpSpread1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.FpSpread1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FpSpread1.EditModeReplace = True
        Me.FpSpread1.FocusRenderer = FlatFocusIndicatorRenderer1
        Me.FpSpread1.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.FpSpread1.HorizontalScrollBar.Name = ""
        FlatScrollBarRenderer5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.FpSpread1.HorizontalScrollBar.Renderer = FlatScrollBarRenderer5
        Me.FpSpread1.HorizontalScrollBar.TabIndex = 504
        Me.FpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.FpSpread1.Location = New System.Drawing.Point(10, 102)
        Me.FpSpread1.Name = "FpSpread1"
        Me.FpSpread1.PaintSelectionHeader = False
        Me.FpSpread1.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.SheetView1})
        Me.FpSpread1.Size = New System.Drawing.Size(1038, 598)
        Me.FpSpread1.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Office2013
        Me.FpSpread1.TabIndex = 2061
        Me.FpSpread1.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.FpSpread1.VerticalScrollBar.Name = ""
        FlatScrollBarRenderer6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.FpSpread1.VerticalScrollBar.Renderer = FlatScrollBarRenderer6
        Me.FpSpread1.VerticalScrollBar.TabIndex = 505
        Me.FpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'SheetView1
        '
        Me.SheetView1.Reset()
        Me.SheetView1.SheetName = "Sheet1"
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
        'Panel_02
        '
        Me.Panel_02.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_02.BackColor = System.Drawing.Color.LightYellow
        Me.Panel_02.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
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
        Me.Panel_02.Size = New System.Drawing.Size(1058, 709)
        Me.Panel_02.TabIndex = 107
        '
        'Button9
        '
        Me.Button9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button9.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button9.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button9.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button9.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button9.FlatAppearance.BorderSize = 0
        Me.Button9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button9.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button9.ForeColor = System.Drawing.Color.White
        Me.Button9.Location = New System.Drawing.Point(938, 62)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(107, 30)
        Me.Button9.TabIndex = 2067
        Me.Button9.Text = "확정 현황조회"
        Me.Button9.UseVisualStyleBackColor = False
        Me.Button9.Visible = False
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
        Me.Label9.Location = New System.Drawing.Point(830, 26)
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
        Me.Label8.Location = New System.Drawing.Point(540, 34)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 17)
        Me.Label8.TabIndex = 2064
        Me.Label8.Text = "0 / 0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label7.Location = New System.Drawing.Point(410, 34)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(122, 17)
        Me.Label7.TabIndex = 2063
        Me.Label7.Text = "배정인원/ 참여인원"
        '
        'Button8
        '
        Me.Button8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button8.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button8.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button8.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button8.FlatAppearance.BorderSize = 0
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button8.ForeColor = System.Drawing.Color.White
        Me.Button8.Location = New System.Drawing.Point(941, 61)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(117, 30)
        Me.Button8.TabIndex = 2062
        Me.Button8.Text = "X 모두 선택안함"
        Me.Button8.UseVisualStyleBackColor = False
        Me.Button8.Visible = False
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
        Me.Button_B05.Location = New System.Drawing.Point(948, 22)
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
        Me.Button_B04.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button_B04.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_B04.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_B04.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_B04.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button_B04.FlatAppearance.BorderSize = 0
        Me.Button_B04.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_B04.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_B04.ForeColor = System.Drawing.Color.White
        Me.Button_B04.Location = New System.Drawing.Point(412, 62)
        Me.Button_B04.Name = "Button_B04"
        Me.Button_B04.Size = New System.Drawing.Size(159, 30)
        Me.Button_B04.TabIndex = 2060
        Me.Button_B04.Text = "자동선택 (추첨기능)"
        Me.Button_B04.UseVisualStyleBackColor = False
        Me.Button_B04.Visible = False
        '
        'Button_B03
        '
        Me.Button_B03.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_B03.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button_B03.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_B03.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_B03.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_B03.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button_B03.FlatAppearance.BorderSize = 0
        Me.Button_B03.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_B03.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_B03.ForeColor = System.Drawing.Color.White
        Me.Button_B03.Location = New System.Drawing.Point(581, 61)
        Me.Button_B03.Name = "Button_B03"
        Me.Button_B03.Size = New System.Drawing.Size(115, 30)
        Me.Button_B03.TabIndex = 2058
        Me.Button_B03.Text = "선택 / 취소"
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
        Me.Button_B01.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button_B01.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_B01.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_B01.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_B01.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button_B01.FlatAppearance.BorderSize = 0
        Me.Button_B01.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_B01.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_B01.ForeColor = System.Drawing.Color.White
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
        Me.Button_B02.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button_B02.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_B02.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_B02.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_B02.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button_B02.FlatAppearance.BorderSize = 0
        Me.Button_B02.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_B02.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_B02.ForeColor = System.Drawing.Color.White
        Me.Button_B02.Location = New System.Drawing.Point(702, 60)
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
        Me.Fp_B01.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Fp_B01.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Fp_B01.ContextMenuStrip = Me.Popup_B01
        Me.Fp_B01.EditModeReplace = True
        Me.Fp_B01.FocusRenderer = FlatFocusIndicatorRenderer1
        Me.Fp_B01.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.Fp_B01.HorizontalScrollBar.Name = ""
        FlatScrollBarRenderer7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Fp_B01.HorizontalScrollBar.Renderer = FlatScrollBarRenderer7
        Me.Fp_B01.HorizontalScrollBar.TabIndex = 502
        Me.Fp_B01.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.Fp_B01.Location = New System.Drawing.Point(10, 102)
        Me.Fp_B01.Name = "Fp_B01"
        Me.Fp_B01.PaintSelectionHeader = False
        Me.Fp_B01.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.Sheet_B01})
        Me.Fp_B01.Size = New System.Drawing.Size(1038, 598)
        Me.Fp_B01.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Office2013
        Me.Fp_B01.TabIndex = 2056
        Me.Fp_B01.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.Fp_B01.VerticalScrollBar.Name = ""
        FlatScrollBarRenderer8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Fp_B01.VerticalScrollBar.Renderer = FlatScrollBarRenderer8
        Me.Fp_B01.VerticalScrollBar.TabIndex = 503
        Me.Fp_B01.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'Popup_B01
        '
        Me.Popup_B01.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Popup_B01.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.Popup_B01.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_B01})
        Me.Popup_B01.Name = "Popup_B01"
        Me.Popup_B01.Size = New System.Drawing.Size(176, 26)
        '
        'Menu_B01
        '
        Me.Menu_B01.Name = "Menu_B01"
        Me.Menu_B01.Size = New System.Drawing.Size(175, 22)
        Me.Menu_B01.Text = "수동선택 / 해제(&C)"
        '
        'Sheet_B01
        '
        Me.Sheet_B01.Reset()
        Me.Sheet_B01.SheetName = "Sheet1"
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
        Me.Sheet_B01.ColumnHeader.Rows.Get(0).Height = 51.0!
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
        'Panel_Low
        '
        Me.Panel_Low.BackgroundImage = CType(resources.GetObject("Panel_Low.BackgroundImage"), System.Drawing.Image)
        Me.Panel_Low.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_Low.Location = New System.Drawing.Point(0, 785)
        Me.Panel_Low.Name = "Panel_Low"
        Me.Panel_Low.Size = New System.Drawing.Size(1058, 25)
        Me.Panel_Low.TabIndex = 106
        '
        'Panel_Title
        '
        Me.Panel_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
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
        Me.Panel_Title.Size = New System.Drawing.Size(1058, 76)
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
        Me.Button12.Location = New System.Drawing.Point(862, 44)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(134, 30)
        Me.Button12.TabIndex = 2079
        Me.Button12.Text = "5. 학급요록/상담"
        Me.Button12.UseVisualStyleBackColor = False
        '
        'Button_04
        '
        Me.Button_04.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_04.AutoSize = True
        Me.Button_04.BackColor = System.Drawing.Color.Transparent
        Me.Button_04.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_04.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.Button_04.FlatAppearance.BorderSize = 0
        Me.Button_04.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.Button_04.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(143, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.Button_04.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_04.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_04.ForeColor = System.Drawing.Color.White
        Me.Button_04.Location = New System.Drawing.Point(258, 44)
        Me.Button_04.Name = "Button_04"
        Me.Button_04.Size = New System.Drawing.Size(207, 30)
        Me.Button_04.TabIndex = 2078
        Me.Button_04.Text = "2. 안내장 발송 및 신청받기"
        Me.Button_04.UseVisualStyleBackColor = False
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
        Me.Button_02.Location = New System.Drawing.Point(471, 44)
        Me.Button_02.Name = "Button_02"
        Me.Button_02.Size = New System.Drawing.Size(171, 30)
        Me.Button_02.TabIndex = 2076
        Me.Button_02.Text = "3. 신청결과  및 조정"
        Me.Button_02.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(736, -1)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(149, 36)
        Me.Button2.TabIndex = 2077
        Me.Button2.Text = "신청 테스트"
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
        Me.Button_03.Location = New System.Drawing.Point(648, 44)
        Me.Button_03.Name = "Button_03"
        Me.Button_03.Size = New System.Drawing.Size(202, 30)
        Me.Button_03.TabIndex = 2074
        Me.Button_03.Text = "4. 최종결과 및 쪽지발송"
        Me.Button_03.UseVisualStyleBackColor = False
        '
        'Button_01
        '
        Me.Button_01.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_01.AutoSize = True
        Me.Button_01.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button_01.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_01.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.Button_01.FlatAppearance.BorderSize = 0
        Me.Button_01.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.Button_01.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(143, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.Button_01.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_01.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_01.ForeColor = System.Drawing.Color.White
        Me.Button_01.Location = New System.Drawing.Point(30, 44)
        Me.Button_01.Name = "Button_01"
        Me.Button_01.Size = New System.Drawing.Size(227, 30)
        Me.Button_01.TabIndex = 2073
        Me.Button_01.Text = "1. 녹색(교통) 계획 시간대 설정"
        Me.Button_01.UseVisualStyleBackColor = False
        '
        'Picture_Close
        '
        Me.Picture_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Picture_Close.BackColor = System.Drawing.Color.Transparent
        Me.Picture_Close.BackgroundImage = CType(resources.GetObject("Picture_Close.BackgroundImage"), System.Drawing.Image)
        Me.Picture_Close.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Picture_Close.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Picture_Close.Location = New System.Drawing.Point(1016, 0)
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
        Me.Picture_Min.Location = New System.Drawing.Point(974, 0)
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
        Me.Label_Title.ForeColor = System.Drawing.Color.White
        Me.Label_Title.Location = New System.Drawing.Point(6, 10)
        Me.Label_Title.Name = "Label_Title"
        Me.Label_Title.Size = New System.Drawing.Size(171, 17)
        Me.Label_Title.TabIndex = 95
        Me.Label_Title.Text = "녹색(교통봉사) 스케줄 관리"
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
        'hs
        '
        Me.hs.BackColor = System.Drawing.Color.White
        Me.hs.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.hs.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.hs.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SEL20, Me.ToolStripSeparator3, Me.SEL10, Me.ToolStripSeparator1})
        Me.hs.Name = "ContextMenuStrip2"
        Me.hs.Size = New System.Drawing.Size(215, 68)
        '
        'SEL20
        '
        Me.SEL20.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.SEL20.ForeColor = System.Drawing.Color.Black
        Me.SEL20.Name = "SEL20"
        Me.SEL20.Size = New System.Drawing.Size(214, 26)
        Me.SEL20.Text = "가정통신문 보내기"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(211, 6)
        '
        'SEL10
        '
        Me.SEL10.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.SEL10.ForeColor = System.Drawing.Color.Black
        Me.SEL10.Image = My.Resources.Resources.han
        Me.SEL10.Name = "SEL10"
        Me.SEL10.Size = New System.Drawing.Size(214, 26)
        Me.SEL10.Text = "가정통신문 (HWP) 보내기"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(211, 6)
        Me.ToolStripSeparator1.Visible = False
        '
        'Form_녹색스케줄
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1060, 812)
        Me.Controls.Add(Me.Panel_Out)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(1060, 733)
        Me.Name = "Form_녹색스케줄"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "상담 시간표 관리"
        Me.Panel_Out.ResumeLayout(False)
        Me.Panel_01.ResumeLayout(False)
        Me.Panel_01.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.Fp_A01, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet_A01, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel_03.ResumeLayout(False)
        Me.Panel_03.PerformLayout()
        CType(Me.Fp_C01, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet_C01, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_04.ResumeLayout(False)
        Me.Panel_04.PerformLayout()
        CType(Me.FpSpread1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SheetView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_02.ResumeLayout(False)
        Me.Panel_02.PerformLayout()
        CType(Me.Fp_B01, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Popup_B01.ResumeLayout(False)
        CType(Me.Sheet_B01, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Title.ResumeLayout(False)
        Me.Panel_Title.PerformLayout()
        CType(Me.Picture_Close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture_Min, System.ComponentModel.ISupportInitialize).EndInit()
        Me.hs.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
