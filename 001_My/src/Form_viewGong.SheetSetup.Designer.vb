Partial Class Form_viewGong
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()

        Dim EnhancedColumnHeaderRenderer13 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer13 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim RoundedFocusIndicatorRenderer1 As FarPoint.Win.Spread.FlatFocusIndicatorRenderer = New FarPoint.Win.Spread.FlatFocusIndicatorRenderer(1, System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(113, Byte), Integer)), System.Drawing.Color.White)
        Dim ColumnHeaderFlat As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("ColumnHeaderFlat")
        Dim FilterBarFlat As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("FilterBarFlat")
        Dim FilterBarCellType1 As FarPoint.Win.Spread.CellType.FilterBarCellType = New FarPoint.Win.Spread.CellType.FilterBarCellType()
        Dim FilterBarHeaderFlat As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("FilterBarHeaderFlat")
        Dim ColumnFooterFlat As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("ColumnFooterFlat")
        Dim RowHeaderFlat As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("RowHeaderFlat")
        Dim CornerHeaderFlat As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("CornerHeaderFlat")
        Dim FlatCornerHeaderRenderer2 As FarPoint.Win.Spread.CellType.FlatCornerHeaderRenderer = New FarPoint.Win.Spread.CellType.FlatCornerHeaderRenderer()
        Dim CornerFooterFlat As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("CornerFooterFlat")
        Dim FlatCornerFooterRenderer2 As FarPoint.Win.Spread.CellType.FlatCornerFooterRenderer = New FarPoint.Win.Spread.CellType.FlatCornerFooterRenderer()
        Dim FilterBarDefaultEnhanced As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("FilterBarDefaultEnhanced")
        Dim FilterBarCellType2 As FarPoint.Win.Spread.CellType.FilterBarCellType = New FarPoint.Win.Spread.CellType.FilterBarCellType()
        Dim ColumnHeaderDefaultEnhanced As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("ColumnHeaderDefaultEnhanced")
        Dim RowHeaderDefaultEnhanced As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("RowHeaderDefaultEnhanced")
        Dim CornerDefaultEnhanced As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("CornerDefaultEnhanced")
        Dim FlatCornerHeaderRenderer3 As FarPoint.Win.Spread.CellType.FlatCornerHeaderRenderer = New FarPoint.Win.Spread.CellType.FlatCornerHeaderRenderer()
        Dim CornerFooterDefaultEnhanced As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("CornerFooterDefaultEnhanced")
        Dim FlatCornerFooterRenderer3 As FarPoint.Win.Spread.CellType.FlatCornerFooterRenderer = New FarPoint.Win.Spread.CellType.FlatCornerFooterRenderer()
        Dim DataAreaDefault As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("DataAreaDefault")
        Dim GeneralCellType1 As FarPoint.Win.Spread.CellType.GeneralCellType = New FarPoint.Win.Spread.CellType.GeneralCellType()
        Dim CustomSkin1 As FarPoint.Win.Spread.SpreadSkin = New FarPoint.Win.Spread.SpreadSkin()
        Dim EnhancedInterfaceRenderer1 As FarPoint.Win.Spread.EnhancedInterfaceRenderer = New FarPoint.Win.Spread.EnhancedInterfaceRenderer()
        Dim ComplexBorder16 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), False, False)
        Dim TextCellType50 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim ComplexBorder17 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), False, False)
        Dim TextCellType51 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim ComplexBorder18 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), False, False)
        Dim TextCellType49 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim ComplexBorder19 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), False, False)
        Dim TextCellType61 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim ComplexBorder20 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), False, False)
        Dim TextCellType62 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim ComplexBorder21 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle), System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))), New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.None), False, False)
        Dim TextCellType60 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType56 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType53 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType55 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType69 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType63 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType73 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType68 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType54 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType77 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType58 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType75 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType80 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType82 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType81 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType66 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType65 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType83 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType57 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType78 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        EnhancedColumnHeaderRenderer13.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer13.Name = "EnhancedColumnHeaderRenderer13"
        EnhancedColumnHeaderRenderer13.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer13.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer13.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer13.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer13.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer13.TextRotationAngle = 0R
        EnhancedColumnHeaderRenderer13.ZoomFactor = 1.0!
        EnhancedRowHeaderRenderer13.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer13.Name = "EnhancedRowHeaderRenderer13"
        EnhancedRowHeaderRenderer13.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer13.PictureZoomEffect = False
        EnhancedRowHeaderRenderer13.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer13.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer13.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer13.TextRotationAngle = 0R
        EnhancedRowHeaderRenderer13.ZoomFactor = 1.0!
        Panel_OutLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Panel_OutLine.BackColor = System.Drawing.Color.White
        Panel_OutLine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Panel_OutLine.Controls.Add(Me.Label7)
        Panel_OutLine.Controls.Add(Me.allSchool)
        Panel_OutLine.Controls.Add(Me.mySchool)
        Panel_OutLine.Controls.Add(Me.Panel4)
        Panel_OutLine.Controls.Add(Me.Panel3)
        Panel_OutLine.Controls.Add(Me.Label3)
        Panel_OutLine.Controls.Add(Me.Label6)
        Panel_OutLine.Controls.Add(Me.Button16)
        Panel_OutLine.Controls.Add(Me.Label5)
        Panel_OutLine.Controls.Add(Me.Label4)
        Panel_OutLine.Controls.Add(Me.Label2)
        Panel_OutLine.Controls.Add(Me.Label1)
        Panel_OutLine.Controls.Add(Me.Rich2)
        Panel_OutLine.Controls.Add(Me.Rich1)
        Panel_OutLine.Controls.Add(Me.Button_03)
        Panel_OutLine.Controls.Add(Me.Button_02)
        Panel_OutLine.Controls.Add(Me.Button_01)
        Panel_OutLine.Controls.Add(Me.Picture_01)
        Panel_OutLine.Controls.Add(Me.Label_Title)
        Panel_OutLine.Controls.Add(Me.PictureBox_Title)
        Panel_OutLine.Controls.Add(Me.Panel2)
        Panel_OutLine.Location = New System.Drawing.Point(0, 0)
        Panel_OutLine.Name = "Panel_OutLine"
        Panel_OutLine.Size = New System.Drawing.Size(1044, 771)
        Panel_OutLine.TabIndex = 102
        '
        'Label7
        '
        Label7.AutoSize = True
        Label7.BackColor = System.Drawing.Color.Transparent
        Label7.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Label7.ForeColor = System.Drawing.Color.Gray
        Label7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label7.Location = New System.Drawing.Point(612, 119)
        Label7.Name = "Label7"
        Label7.Size = New System.Drawing.Size(60, 17)
        Label7.TabIndex = 2203
        Label7.Text = "새로입력"
        Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'allSchool
        '
        allSchool.AutoSize = True
        allSchool.BackColor = System.Drawing.Color.Transparent
        allSchool.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        allSchool.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        allSchool.LinkColor = System.Drawing.Color.DarkGreen
        allSchool.Location = New System.Drawing.Point(235, 238)
        allSchool.Name = "allSchool"
        allSchool.Size = New System.Drawing.Size(73, 17)
        allSchool.TabIndex = 2202
        allSchool.TabStop = True
        allSchool.Text = "타학교자료"
        allSchool.Visible = False
        '
        'mySchool
        '
        mySchool.AutoSize = True
        mySchool.BackColor = System.Drawing.Color.Transparent
        mySchool.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        mySchool.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        mySchool.LinkColor = System.Drawing.Color.DarkGreen
        mySchool.Location = New System.Drawing.Point(134, 238)
        mySchool.Name = "mySchool"
        mySchool.Size = New System.Drawing.Size(86, 17)
        mySchool.TabIndex = 2201
        mySchool.TabStop = True
        mySchool.Text = "우리학교자료"
        mySchool.Visible = False
        '
        'Panel4
        '
        Panel4.Controls.Add(Me.ComboBox1)
        Panel4.Controls.Add(Me.Button1)
        Panel4.Location = New System.Drawing.Point(196, 682)
        Panel4.Name = "Panel4"
        Panel4.Size = New System.Drawing.Size(218, 44)
        Panel4.TabIndex = 2181
        Panel4.Visible = False
        '
        'ComboBox1
        '
        Me.ComboBox1.Font = New System.Drawing.Font("굴림", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6"})
        Me.ComboBox1.Location = New System.Drawing.Point(15, 12)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(48, 24)
        Me.ComboBox1.TabIndex = 2180
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.Button1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(69, 13)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(101, 23)
        Me.Button1.TabIndex = 2179
        Me.Button1.Text = "학년조회"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Panel3
        '
        Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Panel3.Controls.Add(Me.Fp1)
        Panel3.Location = New System.Drawing.Point(52, 258)
        Panel3.Name = "Panel3"
        Panel3.Size = New System.Drawing.Size(937, 418)
        Panel3.TabIndex = 2178
        '
        'Fp1
        '
        Me.Fp1.AccessibleDescription = "Fp1, Sheet1, Row 0, Column 0, 적용횟수"
        Me.Fp1.AllowDragDrop = True
        Me.Fp1.AllowDrop = True
        Me.Fp1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Fp1.BorderStyle = System.Windows.Forms.BorderStyle.None
        RoundedFocusIndicatorRenderer1.Color = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(113, Byte), Integer))
        RoundedFocusIndicatorRenderer1.Thickness = 1
        Me.Fp1.FocusRenderer = RoundedFocusIndicatorRenderer1
        Me.Fp1.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Fp1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.Fp1.Location = New System.Drawing.Point(3, 6)
        Me.Fp1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Fp1.Name = "Fp1"
        ColumnHeaderFlat.BackColor = System.Drawing.Color.White
        ColumnHeaderFlat.ForeColor = System.Drawing.SystemColors.ControlText
        ColumnHeaderFlat.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        ColumnHeaderFlat.NoteIndicatorColor = System.Drawing.Color.Red
        ColumnHeaderFlat.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        ColumnHeaderFlat.VisualStyles = FarPoint.Win.VisualStyles.Auto
        FilterBarFlat.BackColor = System.Drawing.Color.White
        FilterBarCellType1.FormatString = ""
        FilterBarFlat.CellType = FilterBarCellType1
        FilterBarFlat.ForeColor = System.Drawing.SystemColors.ControlText
        FilterBarFlat.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        FilterBarFlat.NoteIndicatorColor = System.Drawing.Color.Red
        FilterBarFlat.Renderer = FilterBarCellType1
        FilterBarFlat.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        FilterBarFlat.VisualStyles = FarPoint.Win.VisualStyles.Auto
        FilterBarHeaderFlat.BackColor = System.Drawing.Color.White
        FilterBarHeaderFlat.ForeColor = System.Drawing.SystemColors.ControlText
        FilterBarHeaderFlat.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        FilterBarHeaderFlat.NoteIndicatorColor = System.Drawing.Color.Red
        FilterBarHeaderFlat.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        FilterBarHeaderFlat.VisualStyles = FarPoint.Win.VisualStyles.Auto
        ColumnFooterFlat.BackColor = System.Drawing.Color.White
        ColumnFooterFlat.ForeColor = System.Drawing.SystemColors.ControlText
        ColumnFooterFlat.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        ColumnFooterFlat.NoteIndicatorColor = System.Drawing.Color.Red
        ColumnFooterFlat.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        ColumnFooterFlat.VisualStyles = FarPoint.Win.VisualStyles.Auto
        RowHeaderFlat.BackColor = System.Drawing.Color.White
        RowHeaderFlat.ForeColor = System.Drawing.SystemColors.ControlText
        RowHeaderFlat.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        RowHeaderFlat.NoteIndicatorColor = System.Drawing.Color.Red
        RowHeaderFlat.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        RowHeaderFlat.VisualStyles = FarPoint.Win.VisualStyles.Auto
        CornerHeaderFlat.BackColor = System.Drawing.Color.White
        CornerHeaderFlat.ForeColor = System.Drawing.SystemColors.ControlText
        CornerHeaderFlat.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        CornerHeaderFlat.NoteIndicatorColor = System.Drawing.Color.Red
        CornerHeaderFlat.Renderer = FlatCornerHeaderRenderer2
        CornerHeaderFlat.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        CornerHeaderFlat.VisualStyles = FarPoint.Win.VisualStyles.Auto
        CornerFooterFlat.BackColor = System.Drawing.Color.White
        CornerFooterFlat.ForeColor = System.Drawing.SystemColors.ControlText
        CornerFooterFlat.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        CornerFooterFlat.NoteIndicatorColor = System.Drawing.Color.Red
        CornerFooterFlat.Renderer = FlatCornerFooterRenderer2
        CornerFooterFlat.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        CornerFooterFlat.VisualStyles = FarPoint.Win.VisualStyles.Auto
        FilterBarDefaultEnhanced.BackColor = System.Drawing.Color.White
        FilterBarCellType2.FormatString = ""
        FilterBarDefaultEnhanced.CellType = FilterBarCellType2
        FilterBarDefaultEnhanced.ForeColor = System.Drawing.SystemColors.ControlText
        FilterBarDefaultEnhanced.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        FilterBarDefaultEnhanced.NoteIndicatorColor = System.Drawing.Color.Red
        FilterBarDefaultEnhanced.Renderer = FilterBarCellType2
        FilterBarDefaultEnhanced.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        FilterBarDefaultEnhanced.VisualStyles = FarPoint.Win.VisualStyles.Auto
        ColumnHeaderDefaultEnhanced.BackColor = System.Drawing.Color.White
        ColumnHeaderDefaultEnhanced.ForeColor = System.Drawing.SystemColors.ControlText
        ColumnHeaderDefaultEnhanced.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        ColumnHeaderDefaultEnhanced.NoteIndicatorColor = System.Drawing.Color.Red
        ColumnHeaderDefaultEnhanced.Renderer = EnhancedColumnHeaderRenderer13
        ColumnHeaderDefaultEnhanced.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        ColumnHeaderDefaultEnhanced.VisualStyles = FarPoint.Win.VisualStyles.Auto
        RowHeaderDefaultEnhanced.BackColor = System.Drawing.Color.White
        RowHeaderDefaultEnhanced.ForeColor = System.Drawing.SystemColors.ControlText
        RowHeaderDefaultEnhanced.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        RowHeaderDefaultEnhanced.NoteIndicatorColor = System.Drawing.Color.Red
        RowHeaderDefaultEnhanced.Renderer = EnhancedRowHeaderRenderer13
        RowHeaderDefaultEnhanced.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        RowHeaderDefaultEnhanced.VisualStyles = FarPoint.Win.VisualStyles.Auto
        CornerDefaultEnhanced.BackColor = System.Drawing.Color.White
        CornerDefaultEnhanced.ForeColor = System.Drawing.SystemColors.ControlText
        CornerDefaultEnhanced.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        CornerDefaultEnhanced.NoteIndicatorColor = System.Drawing.Color.Red
        FlatCornerHeaderRenderer3.ActiveForeColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer))
        FlatCornerHeaderRenderer3.ActiveMouseOverForeColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer))
        FlatCornerHeaderRenderer3.GridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        FlatCornerHeaderRenderer3.NormalTriangleColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer))
        CornerDefaultEnhanced.Renderer = FlatCornerHeaderRenderer3
        CornerDefaultEnhanced.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        CornerDefaultEnhanced.VisualStyles = FarPoint.Win.VisualStyles.Auto
        CornerFooterDefaultEnhanced.BackColor = System.Drawing.Color.White
        CornerFooterDefaultEnhanced.ForeColor = System.Drawing.SystemColors.ControlText
        CornerFooterDefaultEnhanced.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        CornerFooterDefaultEnhanced.NoteIndicatorColor = System.Drawing.Color.Red
        FlatCornerFooterRenderer3.ActiveForeColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer))
        FlatCornerFooterRenderer3.ActiveMouseOverForeColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer))
        FlatCornerFooterRenderer3.GridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        FlatCornerFooterRenderer3.NormalTriangleColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer))
        CornerFooterDefaultEnhanced.Renderer = FlatCornerFooterRenderer3
        CornerFooterDefaultEnhanced.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        CornerFooterDefaultEnhanced.VisualStyles = FarPoint.Win.VisualStyles.Auto
        DataAreaDefault.BackColor = System.Drawing.SystemColors.Window
        GeneralCellType1.AllowEditorVerticalAlign = True
        DataAreaDefault.CellType = GeneralCellType1
        DataAreaDefault.ForeColor = System.Drawing.SystemColors.WindowText
        DataAreaDefault.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        DataAreaDefault.NoteIndicatorColor = System.Drawing.Color.Red
        DataAreaDefault.Renderer = GeneralCellType1
        DataAreaDefault.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        DataAreaDefault.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.Fp1.NamedStyles.AddRange(New FarPoint.Win.Spread.NamedStyle() {ColumnHeaderFlat, FilterBarFlat, FilterBarHeaderFlat, ColumnFooterFlat, RowHeaderFlat, CornerHeaderFlat, CornerFooterFlat, FilterBarDefaultEnhanced, ColumnHeaderDefaultEnhanced, RowHeaderDefaultEnhanced, CornerDefaultEnhanced, CornerFooterDefaultEnhanced, DataAreaDefault})
        Me.Fp1.PaintSelectionHeader = False
        Me.Fp1.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.Fp1_Sheet1})
        Me.Fp1.Size = New System.Drawing.Size(929, 406)
        CustomSkin1.ColumnFooterDefaultStyle = ColumnHeaderDefaultEnhanced
        CustomSkin1.ColumnHeaderDefaultStyle = ColumnHeaderDefaultEnhanced
        CustomSkin1.CornerDefaultStyle = CornerDefaultEnhanced
        CustomSkin1.CornerFooterDefaultStyle = CornerFooterDefaultEnhanced
        CustomSkin1.DefaultStyle = DataAreaDefault
        CustomSkin1.FilterBarDefaultStyle = FilterBarDefaultEnhanced
        CustomSkin1.FilterBarHeaderDefaultStyle = RowHeaderDefaultEnhanced
        CustomSkin1.FocusRenderer = RoundedFocusIndicatorRenderer1
        EnhancedInterfaceRenderer1.ArrowColorDisabled = System.Drawing.Color.FromArgb(CType(CType(178, Byte), Integer), CType(CType(178, Byte), Integer), CType(CType(178, Byte), Integer))
        EnhancedInterfaceRenderer1.ArrowColorEnabled = System.Drawing.Color.FromArgb(CType(CType(166, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(179, Byte), Integer))
        EnhancedInterfaceRenderer1.GrayAreaColor = System.Drawing.Color.White
        EnhancedInterfaceRenderer1.RangeGroupBackgroundColor = System.Drawing.Color.White
        EnhancedInterfaceRenderer1.RangeGroupButtonBorderColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        EnhancedInterfaceRenderer1.RangeGroupLineColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        EnhancedInterfaceRenderer1.ScrollBoxBackgroundColor = System.Drawing.Color.White
        EnhancedInterfaceRenderer1.SheetTabBorderColor = System.Drawing.Color.FromArgb(CType(CType(166, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(179, Byte), Integer))
        EnhancedInterfaceRenderer1.SheetTabLowerActiveColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedInterfaceRenderer1.SheetTabLowerNormalColor = System.Drawing.Color.White
        EnhancedInterfaceRenderer1.SheetTabUpperActiveColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedInterfaceRenderer1.SheetTabUpperNormalColor = System.Drawing.Color.White
        EnhancedInterfaceRenderer1.SplitBarBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(240, Byte), Integer))
        EnhancedInterfaceRenderer1.SplitBarDarkColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(240, Byte), Integer))
        EnhancedInterfaceRenderer1.SplitBarLightColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(240, Byte), Integer))
        EnhancedInterfaceRenderer1.SplitBoxBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer))
        EnhancedInterfaceRenderer1.SplitBoxBorderColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer))
        EnhancedInterfaceRenderer1.TabStripBackgroundColor = System.Drawing.Color.White
        EnhancedInterfaceRenderer1.TabStripButtonBorderColor = System.Drawing.Color.FromArgb(CType(CType(166, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(179, Byte), Integer))
        EnhancedInterfaceRenderer1.TabStripButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        EnhancedInterfaceRenderer1.TabStripButtonLowerActiveColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedInterfaceRenderer1.TabStripButtonLowerNormalColor = System.Drawing.Color.White
        EnhancedInterfaceRenderer1.TabStripButtonLowerPressedColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedInterfaceRenderer1.TabStripButtonStyle = FarPoint.Win.Spread.EnhancedInterfaceRenderer.ButtonStyles.Flat
        EnhancedInterfaceRenderer1.TabStripButtonUpperActiveColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedInterfaceRenderer1.TabStripButtonUpperNormalColor = System.Drawing.Color.White
        EnhancedInterfaceRenderer1.TabStripButtonUpperPressedColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        CustomSkin1.InterfaceRenderer = EnhancedInterfaceRenderer1
        CustomSkin1.Name = "CustomSkin1"
        CustomSkin1.RowHeaderDefaultStyle = RowHeaderDefaultEnhanced
        CustomSkin1.SelectionRenderer = New FarPoint.Win.Spread.GradientSelectionRenderer(System.Drawing.Color.White, System.Drawing.Color.Green, System.Drawing.Drawing2D.LinearGradientMode.Vertical, 20)
        Me.Fp1.Skin = CustomSkin1
        Me.Fp1.TabIndex = 2173
        Me.Fp1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'Fp1_Sheet1
        '
        Me.Fp1_Sheet1.Reset()
        Me.Fp1_Sheet1.SheetName = "Sheet1"
        Me.Fp1_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.Fp1_Sheet1.ColumnCount = 7
        Me.Fp1_Sheet1.RowCount = 101
        Me.Fp1_Sheet1.AllowTableCorner = True
        Me.Fp1_Sheet1.AutoCalculation = False
        Me.Fp1_Sheet1.Cells.Get(0, 0).BackColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(0, 0).Border = ComplexBorder16
        Me.Fp1_Sheet1.Cells.Get(0, 0).CanFocus = True
        TextCellType50.AllowEditorVerticalAlign = True
        Me.Fp1_Sheet1.Cells.Get(0, 0).CellType = TextCellType50
        Me.Fp1_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("맑은 고딕", 8.0!)
        Me.Fp1_Sheet1.Cells.Get(0, 0).ForeColor = System.Drawing.Color.DimGray
        Me.Fp1_Sheet1.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(0, 0).Value = "적용횟수"
        Me.Fp1_Sheet1.Cells.Get(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(0, 1).BackColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(0, 1).Border = ComplexBorder17
        TextCellType51.AllowEditorVerticalAlign = True
        Me.Fp1_Sheet1.Cells.Get(0, 1).CellType = TextCellType51
        Me.Fp1_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("맑은 고딕", 8.0!)
        Me.Fp1_Sheet1.Cells.Get(0, 1).ForeColor = System.Drawing.Color.DimGray
        Me.Fp1_Sheet1.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(0, 1).TextIndent = 10
        Me.Fp1_Sheet1.Cells.Get(0, 1).Value = "수업안내"
        Me.Fp1_Sheet1.Cells.Get(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(0, 2).BackColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(0, 2).Border = ComplexBorder18
        TextCellType49.AllowEditorVerticalAlign = True
        Me.Fp1_Sheet1.Cells.Get(0, 2).CellType = TextCellType49
        Me.Fp1_Sheet1.Cells.Get(0, 2).Font = New System.Drawing.Font("맑은 고딕", 8.0!)
        Me.Fp1_Sheet1.Cells.Get(0, 2).ForeColor = System.Drawing.Color.DimGray
        Me.Fp1_Sheet1.Cells.Get(0, 2).Value = ""
        Me.Fp1_Sheet1.Cells.Get(0, 3).BackColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(0, 3).Border = ComplexBorder19
        TextCellType61.AllowEditorVerticalAlign = True
        Me.Fp1_Sheet1.Cells.Get(0, 3).CellType = TextCellType61
        Me.Fp1_Sheet1.Cells.Get(0, 3).Font = New System.Drawing.Font("맑은 고딕", 8.0!)
        Me.Fp1_Sheet1.Cells.Get(0, 3).ForeColor = System.Drawing.Color.DimGray
        Me.Fp1_Sheet1.Cells.Get(0, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(0, 3).Value = "준비물"
        Me.Fp1_Sheet1.Cells.Get(0, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(0, 4).BackColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(0, 4).Border = ComplexBorder20
        TextCellType62.AllowEditorVerticalAlign = True
        Me.Fp1_Sheet1.Cells.Get(0, 4).CellType = TextCellType62
        Me.Fp1_Sheet1.Cells.Get(0, 4).Font = New System.Drawing.Font("맑은 고딕", 8.0!)
        Me.Fp1_Sheet1.Cells.Get(0, 4).ForeColor = System.Drawing.Color.DimGray
        Me.Fp1_Sheet1.Cells.Get(0, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(0, 4).Value = "작성일시"
        Me.Fp1_Sheet1.Cells.Get(0, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(0, 5).BackColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(0, 5).Border = ComplexBorder21
        TextCellType60.AllowEditorVerticalAlign = True
        Me.Fp1_Sheet1.Cells.Get(0, 5).CellType = TextCellType60
        Me.Fp1_Sheet1.Cells.Get(0, 5).Font = New System.Drawing.Font("맑은 고딕", 8.0!)
        Me.Fp1_Sheet1.Cells.Get(0, 5).ForeColor = System.Drawing.Color.DimGray
        Me.Fp1_Sheet1.Cells.Get(0, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(0, 5).Value = "작성자"
        Me.Fp1_Sheet1.Cells.Get(0, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(1, 0).CanFocus = True
        TextCellType56.AllowEditorVerticalAlign = True
        TextCellType56.StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(1, 0).CellType = TextCellType56
        Me.Fp1_Sheet1.Cells.Get(1, 0).Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Fp1_Sheet1.Cells.Get(1, 0).ForeColor = System.Drawing.Color.Black
        Me.Fp1_Sheet1.Cells.Get(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(1, 0).Locked = False
        Me.Fp1_Sheet1.Cells.Get(1, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(1, 0).VisualStyles = FarPoint.Win.VisualStyles.Auto
        TextCellType53.AllowEditorVerticalAlign = True
        TextCellType53.MaxLength = 2550
        TextCellType53.Multiline = True
        TextCellType53.WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(1, 1).CellType = TextCellType53
        Me.Fp1_Sheet1.Cells.Get(1, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(1, 1).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.Fp1_Sheet1.Cells.Get(1, 1).Locked = False
        Me.Fp1_Sheet1.Cells.Get(1, 1).TextIndent = 10
        Me.Fp1_Sheet1.Cells.Get(1, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(1, 1).VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.Fp1_Sheet1.Cells.Get(1, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(1, 2).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(1, 2).Locked = False
        Me.Fp1_Sheet1.Cells.Get(1, 2).VisualStyles = FarPoint.Win.VisualStyles.Auto
        TextCellType55.AllowEditorVerticalAlign = True
        TextCellType55.MaxLength = 2550
        TextCellType55.Multiline = True
        TextCellType55.WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(1, 3).CellType = TextCellType55
        Me.Fp1_Sheet1.Cells.Get(1, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(1, 3).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(1, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.Fp1_Sheet1.Cells.Get(1, 3).Locked = False
        Me.Fp1_Sheet1.Cells.Get(1, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(1, 3).VisualStyles = FarPoint.Win.VisualStyles.Auto
        TextCellType69.AllowEditorVerticalAlign = True
        TextCellType69.StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(1, 4).CellType = TextCellType69
        Me.Fp1_Sheet1.Cells.Get(1, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(1, 4).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(1, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.Fp1_Sheet1.Cells.Get(1, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(1, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(1, 5).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(1, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(1, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType63.AllowEditorVerticalAlign = True
        TextCellType63.StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(2, 0).CellType = TextCellType63
        Me.Fp1_Sheet1.Cells.Get(2, 0).Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Fp1_Sheet1.Cells.Get(2, 0).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(2, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(2, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType73.AllowEditorVerticalAlign = True
        TextCellType73.MaxLength = 2550
        TextCellType73.Multiline = True
        TextCellType73.WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(2, 1).CellType = TextCellType73
        Me.Fp1_Sheet1.Cells.Get(2, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(2, 1).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(2, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.Fp1_Sheet1.Cells.Get(2, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(2, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(2, 2).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        TextCellType68.AllowEditorVerticalAlign = True
        TextCellType68.MaxLength = 2550
        TextCellType68.Multiline = True
        TextCellType68.WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(2, 3).CellType = TextCellType68
        Me.Fp1_Sheet1.Cells.Get(2, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(2, 3).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(2, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.Fp1_Sheet1.Cells.Get(2, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType54.AllowEditorVerticalAlign = True
        TextCellType54.StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(2, 4).CellType = TextCellType54
        Me.Fp1_Sheet1.Cells.Get(2, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(2, 4).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(2, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.Fp1_Sheet1.Cells.Get(2, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(2, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(2, 5).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(2, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(2, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType77.AllowEditorVerticalAlign = True
        TextCellType77.StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(3, 0).CellType = TextCellType77
        Me.Fp1_Sheet1.Cells.Get(3, 0).Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Fp1_Sheet1.Cells.Get(3, 0).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(3, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(3, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType58.AllowEditorVerticalAlign = True
        TextCellType58.MaxLength = 2550
        TextCellType58.Multiline = True
        TextCellType58.WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(3, 1).CellType = TextCellType58
        Me.Fp1_Sheet1.Cells.Get(3, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(3, 1).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(3, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.Fp1_Sheet1.Cells.Get(3, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(3, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(3, 2).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        TextCellType75.AllowEditorVerticalAlign = True
        TextCellType75.MaxLength = 2550
        TextCellType75.Multiline = True
        TextCellType75.WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(3, 3).CellType = TextCellType75
        Me.Fp1_Sheet1.Cells.Get(3, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(3, 3).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(3, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.Fp1_Sheet1.Cells.Get(3, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType80.AllowEditorVerticalAlign = True
        TextCellType80.StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(3, 4).CellType = TextCellType80
        Me.Fp1_Sheet1.Cells.Get(3, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(3, 4).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(3, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.Fp1_Sheet1.Cells.Get(3, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(3, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(3, 5).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(3, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(3, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType82.AllowEditorVerticalAlign = True
        TextCellType82.StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(4, 0).CellType = TextCellType82
        Me.Fp1_Sheet1.Cells.Get(4, 0).Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Fp1_Sheet1.Cells.Get(4, 0).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(4, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(4, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType81.AllowEditorVerticalAlign = True
        TextCellType81.MaxLength = 2550
        TextCellType81.Multiline = True
        TextCellType81.WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(4, 1).CellType = TextCellType81
        Me.Fp1_Sheet1.Cells.Get(4, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(4, 1).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(4, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.Fp1_Sheet1.Cells.Get(4, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(4, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(4, 2).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        TextCellType66.AllowEditorVerticalAlign = True
        TextCellType66.MaxLength = 2550
        TextCellType66.Multiline = True
        TextCellType66.WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(4, 3).CellType = TextCellType66
        Me.Fp1_Sheet1.Cells.Get(4, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(4, 3).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(4, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.Fp1_Sheet1.Cells.Get(4, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType65.AllowEditorVerticalAlign = True
        TextCellType65.StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(4, 4).CellType = TextCellType65
        Me.Fp1_Sheet1.Cells.Get(4, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(4, 4).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(4, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.Fp1_Sheet1.Cells.Get(4, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(4, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(4, 5).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(4, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(4, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType83.AllowEditorVerticalAlign = True
        TextCellType83.StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(5, 0).CellType = TextCellType83
        Me.Fp1_Sheet1.Cells.Get(5, 0).Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Fp1_Sheet1.Cells.Get(5, 0).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(5, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(5, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        TextCellType57.AllowEditorVerticalAlign = True
        TextCellType57.MaxLength = 2550
        TextCellType57.Multiline = True
        TextCellType57.WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(5, 1).CellType = TextCellType57
        Me.Fp1_Sheet1.Cells.Get(5, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(5, 1).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(5, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.Fp1_Sheet1.Cells.Get(5, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.Fp1_Sheet1.Cells.Get(5, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(5, 2).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        TextCellType78.AllowEditorVerticalAlign = True
        TextCellType78.MaxLength = 2550
        TextCellType78.Multiline = True
        TextCellType78.WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(5, 3).CellType = TextCellType78
        Me.Fp1_Sheet1.Cells.Get(5, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(5, 3).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(5, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left

    End Sub

End Class
