Partial Class Form_2start
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()
        Dim ComplexBorder2 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle)))
        Dim TextCellType7 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType8 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType9 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType10 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType11 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType12 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim FlatFocusIndicatorRenderer1 As FarPoint.Win.Spread.FlatFocusIndicatorRenderer = New FarPoint.Win.Spread.FlatFocusIndicatorRenderer()
        Dim FlatScrollBarRenderer3 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Dim FlatScrollBarRenderer4 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Dim ComplexBorder3 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle)))
        Dim ComplexBorder4 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle)))
        Dim ComplexBorder5 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle)))
        Dim ComplexBorder6 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle)))
        Dim ComplexBorder7 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle)))
        Dim ComplexBorder8 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(CType(6, FarPoint.Win.ComplexBorderSideStyle)))
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 4).Value = "예문(중)"
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 5).BackColor = System.Drawing.Color.LightGray
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 5).Border = ComplexBorder2
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp2_Sheet1.ColumnHeader.Cells.Get(0, 5).Value = "비고"
        Me.Fp2_Sheet1.ColumnHeader.Columns.Default.Resizable = False
        Me.Fp2_Sheet1.ColumnHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Fp2_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Fp2_Sheet1.ColumnHeader.DefaultStyle.Parent = "ColumnHeaderDefaultEnhanced"
        Me.Fp2_Sheet1.ColumnHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Fp2_Sheet1.ColumnHeader.Rows.Get(0).Height = 27.0!
        Me.Fp2_Sheet1.Columns.Default.Resizable = False
        TextCellType7.AllowEditorVerticalAlign = True
        TextCellType7.Multiline = True
        TextCellType7.WordWrap = True
        Me.Fp2_Sheet1.Columns.Get(0).CellType = TextCellType7
        Me.Fp2_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Columns.Get(0).Label = "순"
        Me.Fp2_Sheet1.Columns.Get(0).Locked = True
        Me.Fp2_Sheet1.Columns.Get(0).Resizable = True
        Me.Fp2_Sheet1.Columns.Get(0).Width = 23.0!
        TextCellType8.AllowEditorVerticalAlign = True
        TextCellType8.Multiline = True
        TextCellType8.WordWrap = True
        Me.Fp2_Sheet1.Columns.Get(1).CellType = TextCellType8
        Me.Fp2_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Columns.Get(1).Label = "영역"
        Me.Fp2_Sheet1.Columns.Get(1).Locked = True
        Me.Fp2_Sheet1.Columns.Get(1).Resizable = True
        Me.Fp2_Sheet1.Columns.Get(1).Width = 76.0!
        TextCellType9.AllowEditorVerticalAlign = True
        TextCellType9.Multiline = True
        TextCellType9.WordWrap = True
        Me.Fp2_Sheet1.Columns.Get(2).CellType = TextCellType9
        Me.Fp2_Sheet1.Columns.Get(2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Columns.Get(2).Label = "단원명"
        Me.Fp2_Sheet1.Columns.Get(2).Locked = True
        Me.Fp2_Sheet1.Columns.Get(2).Resizable = True
        Me.Fp2_Sheet1.Columns.Get(2).Width = 57.0!
        TextCellType10.AllowEditorVerticalAlign = True
        TextCellType10.Multiline = True
        TextCellType10.WordWrap = True
        Me.Fp2_Sheet1.Columns.Get(3).CellType = TextCellType10
        Me.Fp2_Sheet1.Columns.Get(3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp2_Sheet1.Columns.Get(3).HorizontalAlignment = CType(4, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp2_Sheet1.Columns.Get(3).Label = "예문(상)"
        Me.Fp2_Sheet1.Columns.Get(3).Locked = True
        Me.Fp2_Sheet1.Columns.Get(3).Resizable = True
        Me.Fp2_Sheet1.Columns.Get(3).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp2_Sheet1.Columns.Get(3).Width = 432.0!
        TextCellType11.AllowEditorVerticalAlign = True
        TextCellType11.Multiline = True
        TextCellType11.WordWrap = True
        Me.Fp2_Sheet1.Columns.Get(4).CellType = TextCellType11
        Me.Fp2_Sheet1.Columns.Get(4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp2_Sheet1.Columns.Get(4).Label = "예문(중)"
        Me.Fp2_Sheet1.Columns.Get(4).Locked = True
        Me.Fp2_Sheet1.Columns.Get(4).Resizable = True
        Me.Fp2_Sheet1.Columns.Get(4).Width = 471.0!
        TextCellType12.AllowEditorVerticalAlign = True
        TextCellType12.Multiline = True
        TextCellType12.WordWrap = True
        Me.Fp2_Sheet1.Columns.Get(5).CellType = TextCellType12
        Me.Fp2_Sheet1.Columns.Get(5).Label = "비고"
        Me.Fp2_Sheet1.Columns.Get(5).Locked = True
        Me.Fp2_Sheet1.Columns.Get(5).Resizable = True
        Me.Fp2_Sheet1.Columns.Get(5).Width = 195.0!
        Me.Fp2_Sheet1.Columns.Get(6).Width = 0.0!
        Me.Fp2_Sheet1.Columns.Get(7).Width = 0.0!
        Me.Fp2_Sheet1.Columns.Get(8).Width = 0.0!
        Me.Fp2_Sheet1.Columns.Get(9).Width = 0.0!
        Me.Fp2_Sheet1.DefaultStyle.Font = New System.Drawing.Font("굴림", 9.0!)
        Me.Fp2_Sheet1.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp2_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Fp2_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.Fp2_Sheet1.DefaultStyle.VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp2_Sheet1.FilterBar.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Fp2_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Fp2_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarDefaultEnhanced"
        Me.Fp2_Sheet1.FilterBar.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Fp2_Sheet1.FilterBarHeaderStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Fp2_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Fp2_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderDefaultEnhanced"
        Me.Fp2_Sheet1.FilterBarHeaderStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Fp2_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.RowMode
        Me.Fp2_Sheet1.RowHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.Fp2_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.Fp2_Sheet1.RowHeader.Columns.Get(0).Width = 23.0!
        Me.Fp2_Sheet1.RowHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Fp2_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Fp2_Sheet1.RowHeader.DefaultStyle.Parent = "RowHeaderDefaultEnhanced"
        Me.Fp2_Sheet1.RowHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Fp2_Sheet1.RowHeader.Rows.Default.Resizable = False
        Me.Fp2_Sheet1.Rows.Default.Height = 26.0!
        Me.Fp2_Sheet1.Rows.Default.Resizable = False
        Me.Fp2_Sheet1.Rows.Get(0).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp2_Sheet1.Rows.Get(0).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(0).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(1).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp2_Sheet1.Rows.Get(1).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(1).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(2).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp2_Sheet1.Rows.Get(2).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(2).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp2_Sheet1.Rows.Get(3).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(3).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(4).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp2_Sheet1.Rows.Get(4).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(4).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(5).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp2_Sheet1.Rows.Get(5).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(5).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(6).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp2_Sheet1.Rows.Get(6).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(6).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(7).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp2_Sheet1.Rows.Get(7).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(7).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(8).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp2_Sheet1.Rows.Get(8).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(8).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(9).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(9).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(10).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(10).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(11).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(11).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(12).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(12).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(13).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(13).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(14).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(14).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(15).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(15).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(16).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(16).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(17).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(17).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(18).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(18).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(19).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(19).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(20).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(20).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(21).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(21).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(22).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(22).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(23).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(23).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(24).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(24).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(25).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(25).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(26).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(26).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(27).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(27).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(28).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(28).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(29).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(29).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(30).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(30).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(31).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(31).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(32).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(32).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(33).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(33).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(34).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(34).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(35).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(35).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(36).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(36).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(37).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(37).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(38).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(38).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(39).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(39).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(40).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(40).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(41).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(41).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(42).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(42).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(43).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(43).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(44).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(44).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(45).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(45).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(46).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(46).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(47).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(47).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(48).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(48).Resizable = True
        Me.Fp2_Sheet1.Rows.Get(49).Height = 45.0!
        Me.Fp2_Sheet1.Rows.Get(49).Resizable = True
        Me.Fp2_Sheet1.SelectionFont = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Fp2_Sheet1.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Fp2_Sheet1.SheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Fp2_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Fp2_Sheet1.SheetCornerStyle.Parent = "CornerDefaultEnhanced"
        Me.Fp2_Sheet1.SheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Fp2_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Font = New System.Drawing.Font("맑은 고딕", 14.25!, System.Drawing.FontStyle.Bold)
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label15.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label15.Location = New System.Drawing.Point(19, 17)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(171, 25)
        Me.Label15.TabIndex = 2195
        Me.Label15.Text = "quarivio 샘플예문"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.Controls.Add(Me.my_email)
        Me.Panel2.Controls.Add(Me.Label24)
        Me.Panel2.Controls.Add(Me.LinkLabel3)
        Me.Panel2.Controls.Add(Me.c3)
        Me.Panel2.Controls.Add(Me.Panel6)
        Me.Panel2.Controls.Add(Me.Label8)
        Me.Panel2.Controls.Add(Me.c4)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.Label11)
        Me.Panel2.Controls.Add(Me.Label14)
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.Panel1)
        Me.Panel2.Controls.Add(Me.c5)
        Me.Panel2.Controls.Add(Me.c2)
        Me.Panel2.Controls.Add(Me.c1)
        Me.Panel2.Controls.Add(Me.Label12)
        Me.Panel2.Controls.Add(Me.저장)
        Me.Panel2.Controls.Add(Me.Fp1)
        Me.Panel2.Location = New System.Drawing.Point(132, 289)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(313, 307)
        Me.Panel2.TabIndex = 2196
        '
        'LinkLabel3
        '
        Me.LinkLabel3.AutoSize = True
        Me.LinkLabel3.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LinkLabel3.Location = New System.Drawing.Point(4000, 8)
        Me.LinkLabel3.Margin = New System.Windows.Forms.Padding(3)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.Size = New System.Drawing.Size(44, 23)
        Me.LinkLabel3.TabIndex = 2184
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Text = "국어"
        '
        'c3
        '
        Me.c3.AutoSize = True
        Me.c3.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.c3.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.c3.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.c3.Location = New System.Drawing.Point(130, 11)
        Me.c3.Margin = New System.Windows.Forms.Padding(3)
        Me.c3.Name = "c3"
        Me.c3.Size = New System.Drawing.Size(37, 19)
        Me.c3.TabIndex = 2180
        Me.c3.TabStop = True
        Me.c3.Text = "행사"
        Me.c3.Visible = False
        '
        'Panel6
        '
        Me.Panel6.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Panel6.BackColor = System.Drawing.Color.Transparent
        Me.Panel6.Controls.Add(Me.ComboBox3)
        Me.Panel6.Location = New System.Drawing.Point(18, 218)
        Me.Panel6.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(196, 36)
        Me.Panel6.TabIndex = 2194
        '
        'ComboBox3
        '
        Me.ComboBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox3.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Items.AddRange(New Object() {"1학년", "2학년", "3학년", "4학년", "5학년", "6학년"})
        Me.ComboBox3.Location = New System.Drawing.Point(6, 2)
        Me.ComboBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(185, 28)
        Me.ComboBox3.TabIndex = 3
        '
        'c4
        '
        Me.c4.AutoSize = True
        Me.c4.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.c4.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.c4.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.c4.Location = New System.Drawing.Point(195, 11)
        Me.c4.Margin = New System.Windows.Forms.Padding(3)
        Me.c4.Name = "c4"
        Me.c4.Size = New System.Drawing.Size(93, 19)
        Me.c4.TabIndex = 2179
        Me.c4.TabStop = True
        Me.c4.Text = "창의주제활동"
        Me.c4.Visible = False
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.Label10.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label10.Location = New System.Drawing.Point(89, 33)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(117, 17)
        Me.Label10.TabIndex = 2172
        Me.Label10.Text = "quarivio 샘플예문"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label10.Visible = False
        '
        'Label11
        '
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.Label11.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label11.Location = New System.Drawing.Point(21, 38)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(60, 17)
        Me.Label11.TabIndex = 2173
        Me.Label11.Text = "공유예문"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label11.Visible = False
        '
        'Label9
        '
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.Label9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label9.Location = New System.Drawing.Point(81, 157)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(86, 17)
        Me.Label9.TabIndex = 2194
        Me.Label9.Text = "아래로행삽입"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.k10)
        Me.Panel1.Controls.Add(Me.k9)
        Me.Panel1.Controls.Add(Me.LinkLabel10)
        Me.Panel1.Controls.Add(Me.k8)
        Me.Panel1.Controls.Add(Me.k7)
        Me.Panel1.Controls.Add(Me.k6)
        Me.Panel1.Controls.Add(Me.k3)
        Me.Panel1.Controls.Add(Me.k4)
        Me.Panel1.Controls.Add(Me.k5)
        Me.Panel1.Controls.Add(Me.k2)
        Me.Panel1.Controls.Add(Me.k1)
        Me.Panel1.Location = New System.Drawing.Point(19, 137)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(195, 37)
        Me.Panel1.TabIndex = 2175
        '
        'k10
        '
        Me.k10.AutoSize = True
        Me.k10.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.k10.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k10.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.k10.Location = New System.Drawing.Point(570, 7)
        Me.k10.Margin = New System.Windows.Forms.Padding(3)
        Me.k10.Name = "k10"
        Me.k10.Size = New System.Drawing.Size(39, 20)
        Me.k10.TabIndex = 2186
        Me.k10.TabStop = True
        Me.k10.Text = "국어"
        Me.k10.Visible = False
        '
        'k9
        '
        Me.k9.AutoSize = True
        Me.k9.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.k9.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k9.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.k9.Location = New System.Drawing.Point(510, 8)
        Me.k9.Margin = New System.Windows.Forms.Padding(3)
        Me.k9.Name = "k9"
        Me.k9.Size = New System.Drawing.Size(39, 20)
        Me.k9.TabIndex = 2185
        Me.k9.TabStop = True
        Me.k9.Text = "국어"
        Me.k9.Visible = False
        '
        'LinkLabel10
        '
        Me.LinkLabel10.AutoSize = True
        Me.LinkLabel10.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LinkLabel10.Location = New System.Drawing.Point(4000, 8)
        Me.LinkLabel10.Margin = New System.Windows.Forms.Padding(3)
        Me.LinkLabel10.Name = "LinkLabel10"
        Me.LinkLabel10.Size = New System.Drawing.Size(44, 23)
        Me.LinkLabel10.TabIndex = 2184
        Me.LinkLabel10.TabStop = True
        Me.LinkLabel10.Text = "국어"
        '
        'k8
        '
        Me.k8.AutoSize = True
        Me.k8.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.k8.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k8.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.k8.Location = New System.Drawing.Point(450, 8)
        Me.k8.Margin = New System.Windows.Forms.Padding(3)
        Me.k8.Name = "k8"
        Me.k8.Size = New System.Drawing.Size(39, 20)
        Me.k8.TabIndex = 2183
        Me.k8.TabStop = True
        Me.k8.Text = "국어"
        Me.k8.Visible = False
        '
        'k7
        '
        Me.k7.AutoSize = True
        Me.k7.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.k7.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k7.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.k7.Location = New System.Drawing.Point(390, 8)
        Me.k7.Margin = New System.Windows.Forms.Padding(3)
        Me.k7.Name = "k7"
        Me.k7.Size = New System.Drawing.Size(39, 20)
        Me.k7.TabIndex = 2182
        Me.k7.TabStop = True
        Me.k7.Text = "국어"
        Me.k7.Visible = False
        '
        'k6
        '
        Me.k6.AutoSize = True
        Me.k6.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.k6.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k6.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.k6.Location = New System.Drawing.Point(330, 8)
        Me.k6.Margin = New System.Windows.Forms.Padding(3)
        Me.k6.Name = "k6"
        Me.k6.Size = New System.Drawing.Size(39, 20)
        Me.k6.TabIndex = 2181
        Me.k6.TabStop = True
        Me.k6.Text = "국어"
        Me.k6.Visible = False
        '
        'k3
        '
        Me.k3.AutoSize = True
        Me.k3.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.k3.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k3.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.k3.Location = New System.Drawing.Point(150, 8)
        Me.k3.Margin = New System.Windows.Forms.Padding(3)
        Me.k3.Name = "k3"
        Me.k3.Size = New System.Drawing.Size(39, 20)
        Me.k3.TabIndex = 2180
        Me.k3.TabStop = True
        Me.k3.Text = "국어"
        Me.k3.Visible = False
        '
        'k4
        '
        Me.k4.AutoSize = True
        Me.k4.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.k4.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k4.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.k4.Location = New System.Drawing.Point(210, 8)
        Me.k4.Margin = New System.Windows.Forms.Padding(3)
        Me.k4.Name = "k4"
        Me.k4.Size = New System.Drawing.Size(39, 20)
        Me.k4.TabIndex = 2179
        Me.k4.TabStop = True
        Me.k4.Text = "국어"
        Me.k4.Visible = False
        '
        'k5
        '
        Me.k5.AutoSize = True
        Me.k5.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.k5.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k5.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.k5.Location = New System.Drawing.Point(270, 8)
        Me.k5.Margin = New System.Windows.Forms.Padding(3)
        Me.k5.Name = "k5"
        Me.k5.Size = New System.Drawing.Size(39, 20)
        Me.k5.TabIndex = 2178
        Me.k5.TabStop = True
        Me.k5.Text = "국어"
        Me.k5.Visible = False
        '
        'k2
        '
        Me.k2.AutoSize = True
        Me.k2.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.k2.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k2.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.k2.Location = New System.Drawing.Point(90, 8)
        Me.k2.Margin = New System.Windows.Forms.Padding(3)
        Me.k2.Name = "k2"
        Me.k2.Size = New System.Drawing.Size(39, 20)
        Me.k2.TabIndex = 2177
        Me.k2.TabStop = True
        Me.k2.Text = "국어"
        Me.k2.Visible = False
        '
        'k1
        '
        Me.k1.AutoSize = True
        Me.k1.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.k1.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k1.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.k1.Location = New System.Drawing.Point(30, 8)
        Me.k1.Margin = New System.Windows.Forms.Padding(3)
        Me.k1.Name = "k1"
        Me.k1.Size = New System.Drawing.Size(39, 20)
        Me.k1.TabIndex = 2175
        Me.k1.TabStop = True
        Me.k1.Text = "국어"
        Me.k1.Visible = False
        '
        'c5
        '
        Me.c5.AutoSize = True
        Me.c5.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.c5.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.c5.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.c5.Location = New System.Drawing.Point(309, 13)
        Me.c5.Margin = New System.Windows.Forms.Padding(3)
        Me.c5.Name = "c5"
        Me.c5.Size = New System.Drawing.Size(59, 19)
        Me.c5.TabIndex = 2178
        Me.c5.TabStop = True
        Me.c5.Text = "7대안전"
        Me.c5.Visible = False
        '
        'c2
        '
        Me.c2.AutoSize = True
        Me.c2.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.c2.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.c2.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.c2.Location = New System.Drawing.Point(80, 11)
        Me.c2.Margin = New System.Windows.Forms.Padding(3)
        Me.c2.Name = "c2"
        Me.c2.Size = New System.Drawing.Size(37, 19)
        Me.c2.TabIndex = 2177
        Me.c2.TabStop = True
        Me.c2.Text = "적응"
        Me.c2.Visible = False
        '
        'c1
        '
        Me.c1.AutoSize = True
        Me.c1.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.c1.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.c1.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.c1.Location = New System.Drawing.Point(30, 11)
        Me.c1.Margin = New System.Windows.Forms.Padding(3)
        Me.c1.Name = "c1"
        Me.c1.Size = New System.Drawing.Size(37, 19)
        Me.c1.TabIndex = 2175
        Me.c1.TabStop = True
        Me.c1.Text = "자치"
        Me.c1.Visible = False
        '
        'Label12
        '
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.Label12.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label12.Location = New System.Drawing.Point(146, 145)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(47, 17)
        Me.Label12.TabIndex = 2190
        Me.Label12.Text = "행삭제"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '저장
        '
        Me.저장.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.저장.AutoSize = True
        Me.저장.BackColor = System.Drawing.Color.Transparent
        Me.저장.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.저장.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.저장.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.저장.Location = New System.Drawing.Point(85, 145)
        Me.저장.Name = "저장"
        Me.저장.Size = New System.Drawing.Size(34, 17)
        Me.저장.TabIndex = 2189
        Me.저장.Text = "저장"
        Me.저장.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Fp1
        '
        Me.Fp1.AccessibleDescription = "Fp1, Sheet1, Row 0, Column 0, "
        Me.Fp1.AllowUserToTouchZoom = False
        Me.Fp1.AllowUserZoom = False
        Me.Fp1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Fp1.ButtonDrawMode = CType(4, FarPoint.Win.Spread.ButtonDrawModes)
        Me.Fp1.ClipboardOptions = FarPoint.Win.Spread.ClipboardOptions.NoHeaders
        Me.Fp1.EditModeReplace = True
        Me.Fp1.FocusRenderer = FlatFocusIndicatorRenderer1
        Me.Fp1.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Fp1.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.Fp1.HorizontalScrollBar.Name = ""
        FlatScrollBarRenderer3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Fp1.HorizontalScrollBar.Renderer = FlatScrollBarRenderer3
        Me.Fp1.HorizontalScrollBar.TabIndex = 216
        Me.Fp1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.Fp1.Location = New System.Drawing.Point(238, 38)
        Me.Fp1.Name = "Fp1"
        Me.Fp1.ScrollBarTrackPolicy = FarPoint.Win.Spread.ScrollBarTrackPolicy.Both
        Me.Fp1.SelectionBlockOptions = CType((FarPoint.Win.Spread.SelectionBlockOptions.Cells Or FarPoint.Win.Spread.SelectionBlockOptions.Columns Or FarPoint.Win.Spread.SelectionBlockOptions.Rows), FarPoint.Win.Spread.SelectionBlockOptions)
        Me.Fp1.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.Fp1_Sheet1})
        Me.Fp1.Size = New System.Drawing.Size(130, 227)
        Me.Fp1.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Office2013
        Me.Fp1.TabIndex = 2169
        Me.Fp1.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.Fp1.VerticalScrollBar.Name = ""
        FlatScrollBarRenderer4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Fp1.VerticalScrollBar.Renderer = FlatScrollBarRenderer4
        Me.Fp1.VerticalScrollBar.TabIndex = 217
        Me.Fp1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'Fp1_Sheet1
        '
        Me.Fp1_Sheet1.Reset()
        Me.Fp1_Sheet1.SheetName = "Sheet1"
        Me.Fp1_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.Fp1_Sheet1.ColumnCount = 9
        Me.Fp1_Sheet1.RowCount = 50
        Me.Fp1_Sheet1.Cells.Get(0, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(0, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(0, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(1, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(1, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(1, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(2, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(2, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(2, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(3, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(3, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(3, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(4, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(4, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(4, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(5, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(5, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(5, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(6, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(6, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(6, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(7, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(7, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(7, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(8, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(8, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(8, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(9, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(9, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(9, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(10, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(10, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(10, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(11, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(11, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(11, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(12, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(12, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(12, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(13, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(13, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(13, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(14, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(14, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(14, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(15, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(15, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(15, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(16, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(16, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(16, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(17, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(17, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(17, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(18, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(18, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(18, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(19, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(19, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(19, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(20, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(20, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(20, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(21, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(21, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(21, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(22, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(22, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(22, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(23, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(23, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(23, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(24, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(24, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(24, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(25, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(25, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(25, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(25, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(26, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(26, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(26, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(26, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(27, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(27, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(27, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(27, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(28, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(28, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(28, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(28, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(29, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(29, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(29, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(29, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(30, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(30, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(30, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(30, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(31, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(31, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(31, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(31, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(32, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(32, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(32, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(32, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(33, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(33, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(33, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(33, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(34, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(34, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(34, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(34, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(35, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(35, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(35, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(35, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(36, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(36, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(36, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(36, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(37, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(37, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(37, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(37, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(38, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(38, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(38, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(38, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(39, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(39, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(39, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(39, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(40, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(40, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(40, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(40, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(41, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(41, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(41, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(41, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(42, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(42, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(42, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(42, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(43, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(43, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(43, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(43, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(44, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(44, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(44, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(44, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(45, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(45, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(45, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(45, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(46, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(46, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(46, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(46, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(47, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(47, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(47, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(47, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(48, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(48, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(48, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(48, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(49, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(49, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(49, 3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Cells.Get(49, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.ColumnFooter.Columns.Default.Resizable = False
        Me.Fp1_Sheet1.ColumnFooter.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Fp1_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Fp1_Sheet1.ColumnFooter.DefaultStyle.Parent = "ColumnFooterFlat"
        Me.Fp1_Sheet1.ColumnFooter.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Fp1_Sheet1.ColumnFooterSheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Fp1_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Fp1_Sheet1.ColumnFooterSheetCornerStyle.Parent = "CornerFooterFlat"
        Me.Fp1_Sheet1.ColumnFooterSheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Fp1_Sheet1.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 0).BackColor = System.Drawing.Color.LightGray
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 0).Border = ComplexBorder3
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 0).NoteStyle = CType(1, FarPoint.Win.Spread.NoteStyle)
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "순"
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 1).BackColor = System.Drawing.Color.LightGray
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 1).Border = ComplexBorder4
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "영역"
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 2).BackColor = System.Drawing.Color.LightGray
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 2).Border = ComplexBorder5
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 2).Value = "단원명"
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 3).BackColor = System.Drawing.Color.LightGray
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 3).Border = ComplexBorder6
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 3).Value = "예문(상)"
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 4).BackColor = System.Drawing.Color.LightGray
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 4).Border = ComplexBorder7
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 4).Value = "예문(중)"
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 5).BackColor = System.Drawing.Color.LightGray
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 5).Border = ComplexBorder8
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 5).Value = "비고"
    End Sub

End Class
