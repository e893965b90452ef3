Partial Class Form_2start
    Inherits System.Windows.Forms.Form

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        Dim ComplexBorder1 As FarPoint.Win.ComplexBorder = New FarPoint.Win.ComplexBorder(New FarPoint.Win.ComplexBorderSide(FarPoint.Win.ComplexBorderSideStyle.DoubleLine))
        Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType2 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType3 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType4 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_2start))
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 8).BackColor = System.Drawing.Color.LightGray
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 8).Border = ComplexBorder1
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.ColumnHeader.Cells.Get(0, 8).Value = "비고"
        Me.Fp1_Sheet1.ColumnHeader.Columns.Default.Resizable = False
        Me.Fp1_Sheet1.ColumnHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Fp1_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Fp1_Sheet1.ColumnHeader.DefaultStyle.Parent = "ColumnHeaderFlat"
        Me.Fp1_Sheet1.ColumnHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Fp1_Sheet1.ColumnHeader.Rows.Get(0).Height = 27.0!
        Me.Fp1_Sheet1.Columns.Default.Resizable = False
        Me.Fp1_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Columns.Get(0).Label = "순"
        Me.Fp1_Sheet1.Columns.Get(0).Resizable = True
        Me.Fp1_Sheet1.Columns.Get(0).Width = 23.0!
        TextCellType1.AllowEditorVerticalAlign = True
        TextCellType1.MaxLength = 2550
        TextCellType1.Multiline = True
        TextCellType1.WordWrap = True
        Me.Fp1_Sheet1.Columns.Get(1).CellType = TextCellType1
        Me.Fp1_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Columns.Get(1).Label = "영역"
        Me.Fp1_Sheet1.Columns.Get(1).Resizable = True
        Me.Fp1_Sheet1.Columns.Get(1).Width = 76.0!
        TextCellType2.AllowEditorVerticalAlign = True
        TextCellType2.MaxLength = 2550
        TextCellType2.Multiline = True
        TextCellType2.WordWrap = True
        Me.Fp1_Sheet1.Columns.Get(2).CellType = TextCellType2
        Me.Fp1_Sheet1.Columns.Get(2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Columns.Get(2).Label = "단원명"
        Me.Fp1_Sheet1.Columns.Get(2).Resizable = True
        Me.Fp1_Sheet1.Columns.Get(2).Width = 57.0!
        TextCellType3.AllowEditorVerticalAlign = True
        TextCellType3.MaxLength = 2550
        TextCellType3.Multiline = True
        TextCellType3.WordWrap = True
        Me.Fp1_Sheet1.Columns.Get(3).CellType = TextCellType3
        Me.Fp1_Sheet1.Columns.Get(3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Columns.Get(3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Justify
        Me.Fp1_Sheet1.Columns.Get(3).Label = "예문(상)"
        Me.Fp1_Sheet1.Columns.Get(3).Resizable = True
        Me.Fp1_Sheet1.Columns.Get(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.Fp1_Sheet1.Columns.Get(3).Width = 308.0!
        TextCellType4.AllowEditorVerticalAlign = True
        TextCellType4.MaxLength = 2550
        TextCellType4.Multiline = True
        TextCellType4.WordWrap = True
        Me.Fp1_Sheet1.Columns.Get(4).CellType = TextCellType4
        Me.Fp1_Sheet1.Columns.Get(4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Columns.Get(4).Label = "예문(중)"
        Me.Fp1_Sheet1.Columns.Get(4).Resizable = True
        Me.Fp1_Sheet1.Columns.Get(4).Width = 295.0!
        Me.Fp1_Sheet1.Columns.Get(5).Label = "비고"
        Me.Fp1_Sheet1.Columns.Get(5).Resizable = True
        Me.Fp1_Sheet1.Columns.Get(5).Width = 110.0!
        Me.Fp1_Sheet1.Columns.Get(6).Resizable = True
        Me.Fp1_Sheet1.Columns.Get(6).Width = 0.0!
        Me.Fp1_Sheet1.Columns.Get(7).Resizable = True
        Me.Fp1_Sheet1.Columns.Get(7).Width = 0.0!
        Me.Fp1_Sheet1.Columns.Get(8).Label = "비고"
        Me.Fp1_Sheet1.Columns.Get(8).Resizable = True
        Me.Fp1_Sheet1.Columns.Get(8).Width = 0.0!
        Me.Fp1_Sheet1.DefaultStyle.Font = New System.Drawing.Font("굴림", 9.0!)
        Me.Fp1_Sheet1.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.Fp1_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Fp1_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.Fp1_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.Fp1_Sheet1.FilterBar.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Fp1_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Fp1_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarFlat"
        Me.Fp1_Sheet1.FilterBar.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Fp1_Sheet1.FilterBarHeaderStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Fp1_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Fp1_Sheet1.FilterBarHeaderStyle.Parent = "FilterBarHeaderFlat"
        Me.Fp1_Sheet1.FilterBarHeaderStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Fp1_Sheet1.Protect = False
        Me.Fp1_Sheet1.RowHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.Fp1_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.Fp1_Sheet1.RowHeader.Columns.Get(0).Width = 23.0!
        Me.Fp1_Sheet1.RowHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Fp1_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Fp1_Sheet1.RowHeader.DefaultStyle.Parent = "RowHeaderFlat"
        Me.Fp1_Sheet1.RowHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Fp1_Sheet1.RowHeader.Rows.Default.Resizable = False
        Me.Fp1_Sheet1.Rows.Default.Height = 26.0!
        Me.Fp1_Sheet1.Rows.Default.Resizable = False
        Me.Fp1_Sheet1.Rows.Get(0).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Rows.Get(0).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(0).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(1).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Rows.Get(1).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(1).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(2).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Rows.Get(2).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(2).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(3).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Rows.Get(3).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(3).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(4).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Rows.Get(4).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(4).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(5).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Rows.Get(5).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(5).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(6).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Rows.Get(6).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(6).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(7).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Rows.Get(7).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(7).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(8).Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.Fp1_Sheet1.Rows.Get(8).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(8).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(9).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(9).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(10).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(10).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(11).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(11).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(12).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(12).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(13).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(13).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(14).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(14).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(15).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(15).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(16).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(16).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(17).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(17).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(18).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(18).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(19).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(19).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(20).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(20).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(21).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(21).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(22).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(22).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(23).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(23).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(24).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(24).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(25).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(25).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(26).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(26).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(27).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(27).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(28).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(28).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(29).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(29).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(30).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(30).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(31).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(31).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(32).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(32).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(33).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(33).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(34).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(34).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(35).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(35).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(36).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(36).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(37).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(37).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(38).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(38).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(39).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(39).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(40).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(40).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(41).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(41).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(42).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(42).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(43).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(43).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(44).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(44).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(45).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(45).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(46).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(46).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(47).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(47).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(48).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(48).Resizable = True
        Me.Fp1_Sheet1.Rows.Get(49).Height = 45.0!
        Me.Fp1_Sheet1.Rows.Get(49).Resizable = True
        Me.Fp1_Sheet1.SheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Fp1_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Fp1_Sheet1.SheetCornerStyle.Parent = "CornerHeaderFlat"
        Me.Fp1_Sheet1.SheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Fp1_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'Serch
        '
        Me.Serch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Serch.BackColor = System.Drawing.Color.White
        Me.Serch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Serch.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Serch.ForeColor = System.Drawing.Color.Black
        Me.Serch.Location = New System.Drawing.Point(958, 16)
        Me.Serch.Margin = New System.Windows.Forms.Padding(2)
        Me.Serch.MaxLength = 50
        Me.Serch.Name = "Serch"
        Me.Serch.Size = New System.Drawing.Size(232, 29)
        Me.Serch.TabIndex = 2192
        '
        'Label13
        '
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.Label13.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label13.Location = New System.Drawing.Point(217, 131)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(73, 17)
        Me.Label13.TabIndex = 2191
        Me.Label13.Text = "위로행삽입"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.Label7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label7.Location = New System.Drawing.Point(324, 131)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 17)
        Me.Label7.TabIndex = 2170
        Me.Label7.Text = "나의 선별 예문"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '창의적
        '
        Me.창의적.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.창의적.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.창의적.Controls.Add(Me.Label5)
        Me.창의적.Controls.Add(Me.PictureBox8)
        Me.창의적.Cursor = System.Windows.Forms.Cursors.Default
        Me.창의적.Dock = System.Windows.Forms.DockStyle.Fill
        Me.창의적.Font = New System.Drawing.Font("맑은 고딕", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.창의적.Location = New System.Drawing.Point(0, 638)
        Me.창의적.Name = "창의적"
        Me.창의적.Size = New System.Drawing.Size(1542, 252)
        Me.창의적.TabIndex = 2174
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label5.Location = New System.Drawing.Point(105, -287)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(114, 20)
        Me.Label5.TabIndex = 2173
        Me.Label5.Text = "창의적체험활동"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox8
        '
        Me.PictureBox8.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PictureBox8.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.PictureBox8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox8.Location = New System.Drawing.Point(105, -255)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(670, 3)
        Me.PictureBox8.TabIndex = 2166
        Me.PictureBox8.TabStop = False
        '
        'MAIN
        '
        Me.MAIN.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.MAIN.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MAIN.Controls.Add(Me.Label28)
        Me.MAIN.Controls.Add(Me.Label27)
        Me.MAIN.Controls.Add(Me.Label26)
        Me.MAIN.Controls.Add(Me.Label25)
        Me.MAIN.Controls.Add(Me.PictureBox4)
        Me.MAIN.Controls.Add(Me.Button4)
        Me.MAIN.Controls.Add(Me.Button8)
        Me.MAIN.Controls.Add(Me.Button2)
        Me.MAIN.Controls.Add(Me.Button99)
        Me.MAIN.Controls.Add(Me.Label1)
        Me.MAIN.Cursor = System.Windows.Forms.Cursors.Default
        Me.MAIN.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MAIN.Font = New System.Drawing.Font("맑은 고딕", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.MAIN.Location = New System.Drawing.Point(0, 638)
        Me.MAIN.Name = "MAIN"
        Me.MAIN.Size = New System.Drawing.Size(1542, 252)
        Me.MAIN.TabIndex = 2168
        '
        'Label28
        '
        Me.Label28.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label28.AutoSize = True
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        Me.Label28.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label28.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.Label28.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label28.Location = New System.Drawing.Point(983, 23)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(91, 17)
        Me.Label28.TabIndex = 2173
        Me.Label28.Text = "학부모 알림톡"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label27
        '
        Me.Label27.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label27.AutoSize = True
        Me.Label27.BackColor = System.Drawing.Color.Transparent
        Me.Label27.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label27.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.Label27.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label27.Location = New System.Drawing.Point(801, 23)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(117, 17)
        Me.Label27.TabIndex = 2174
        Me.Label27.Text = "행동발달 종합의견"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label26
        '
        Me.Label26.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label26.AutoSize = True
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.Label26.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label26.Location = New System.Drawing.Point(625, 25)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(99, 17)
        Me.Label26.TabIndex = 2175
        Me.Label26.Text = "창의적체험활동"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label25
        '
        Me.Label25.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label25.AutoSize = True
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.Label25.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label25.Location = New System.Drawing.Point(451, 23)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(86, 17)
        Me.Label25.TabIndex = 2176
        Me.Label25.Text = "교과발달상황"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox4
        '
        Me.PictureBox4.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PictureBox4.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.PictureBox4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox4.Location = New System.Drawing.Point(425, 69)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(670, 3)
        Me.PictureBox4.TabIndex = 2172
        Me.PictureBox4.TabStop = False
        '
        'Button4
        '
        Me.Button4.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button4.BackgroundImage = CType(resources.GetObject("Button4.BackgroundImage"), System.Drawing.Image)
        Me.Button4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button4.FlatAppearance.BorderSize = 0
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Font = New System.Drawing.Font("맑은 고딕", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button4.ForeColor = System.Drawing.Color.White
        Me.Button4.Location = New System.Drawing.Point(967, -113)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(130, 130)
        Me.Button4.TabIndex = 2171
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Button8
        '
        Me.Button8.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button8.BackgroundImage = CType(resources.GetObject("Button8.BackgroundImage"), System.Drawing.Image)
        Me.Button8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button8.FlatAppearance.BorderSize = 0
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.Font = New System.Drawing.Font("맑은 고딕", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button8.ForeColor = System.Drawing.Color.White
        Me.Button8.Location = New System.Drawing.Point(427, -113)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(130, 130)
        Me.Button8.TabIndex = 2170
        Me.Button8.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button2.BackgroundImage = CType(resources.GetObject("Button2.BackgroundImage"), System.Drawing.Image)
        Me.Button2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button2.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(161, Byte), Integer))
        Me.Button2.FlatAppearance.BorderSize = 0
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Font = New System.Drawing.Font("맑은 고딕", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.Location = New System.Drawing.Point(787, -113)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(130, 130)
        Me.Button2.TabIndex = 2169
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button99
        '
        Me.Button99.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button99.BackgroundImage = CType(resources.GetObject("Button99.BackgroundImage"), System.Drawing.Image)
        Me.Button99.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button99.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button99.FlatAppearance.BorderSize = 0
        Me.Button99.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button99.Font = New System.Drawing.Font("맑은 고딕", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button99.ForeColor = System.Drawing.Color.White
        Me.Button99.Location = New System.Drawing.Point(607, -113)
        Me.Button99.Name = "Button99"
        Me.Button99.Size = New System.Drawing.Size(130, 130)
        Me.Button99.TabIndex = 2168
        Me.Button99.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label1.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.DimGray
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label1.Location = New System.Drawing.Point(202, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(119, 21)
        Me.Label1.TabIndex = 2127
        Me.Label1.Text = "창의적 체험활동"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LEFT2
        '
        Me.LEFT2.BackColor = System.Drawing.Color.White
        Me.LEFT2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.LEFT2.Dock = System.Windows.Forms.DockStyle.Top
        Me.LEFT2.Location = New System.Drawing.Point(0, 628)
        Me.LEFT2.Name = "LEFT2"
        Me.LEFT2.Size = New System.Drawing.Size(1542, 10)
        Me.LEFT2.TabIndex = 2156
        '
        'Panel_Lower
        '
        Me.Panel_Lower.BackColor = System.Drawing.Color.White
        Me.Panel_Lower.BackgroundImage = Global.My.Resources.Resource_Messenger.메인화면_하단상태바
        Me.Panel_Lower.Controls.Add(Me.updatetext)
        Me.Panel_Lower.Controls.Add(Me.Button13)
        Me.Panel_Lower.Controls.Add(Me.Label17)
        Me.Panel_Lower.Controls.Add(Me.PictureBox2)
        Me.Panel_Lower.Controls.Add(Me.Button12)
        Me.Panel_Lower.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_Lower.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Panel_Lower.Location = New System.Drawing.Point(0, 890)
        Me.Panel_Lower.Name = "Panel_Lower"
        Me.Panel_Lower.Size = New System.Drawing.Size(1542, 23)
        Me.Panel_Lower.TabIndex = 115
        '
        'updatetext
        '
        Me.updatetext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.updatetext.AutoSize = True
        Me.updatetext.BackColor = System.Drawing.Color.Transparent
        Me.updatetext.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.updatetext.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.updatetext.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.updatetext.Location = New System.Drawing.Point(1222, 4)
        Me.updatetext.Name = "updatetext"
        Me.updatetext.Size = New System.Drawing.Size(156, 15)
        Me.updatetext.TabIndex = 2140
        Me.updatetext.Text = "업데이트일자 : 2019-03-07"
        Me.updatetext.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button13
        '
        Me.Button13.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button13.BackColor = System.Drawing.Color.Gainsboro
        Me.Button13.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button13.FlatAppearance.BorderSize = 0
        Me.Button13.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkGray
        Me.Button13.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightGray
        Me.Button13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button13.Font = New System.Drawing.Font("맑은 고딕", 8.25!)
        Me.Button13.ForeColor = System.Drawing.Color.Black
        Me.Button13.Location = New System.Drawing.Point(127, 2)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(120, 20)
        Me.Button13.TabIndex = 2164
        Me.Button13.Text = "원격지원받기"
        Me.Button13.UseVisualStyleBackColor = False
        '
        'Label17
        '
        Me.Label17.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label17.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label17.Location = New System.Drawing.Point(1384, 4)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(134, 15)
        Me.Label17.TabIndex = 2148
        Me.Label17.Text = "*문의 : 010-0000-0000"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.SizeNWSE
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(1521, 3)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(18, 18)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 105
        Me.PictureBox2.TabStop = False
        '
        'Button12
        '
        Me.Button12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button12.BackColor = System.Drawing.Color.Gainsboro
        Me.Button12.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button12.FlatAppearance.BorderSize = 0
        Me.Button12.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkGray
        Me.Button12.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightGray
        Me.Button12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button12.Font = New System.Drawing.Font("맑은 고딕", 8.25!)
        Me.Button12.ForeColor = System.Drawing.Color.Black
        Me.Button12.Location = New System.Drawing.Point(1, 2)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(120, 20)
        Me.Button12.TabIndex = 2163
        Me.Button12.Text = "수동업데이트"
        Me.Button12.UseVisualStyleBackColor = False
        '
        'Jin
        '
        Me.Jin.BackColor = System.Drawing.Color.White
        Me.Jin.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Jin.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Jin.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sel30, Me.ToolStripSeparator6, Me.sel40, Me.ToolStripSeparator7})
        Me.Jin.Name = "ContextMenuStrip2"
        Me.Jin.Size = New System.Drawing.Size(167, 60)
        '
        'sel30
        '
        Me.sel30.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.sel30.ForeColor = System.Drawing.Color.Black
        Me.sel30.Name = "sel30"
        Me.sel30.Size = New System.Drawing.Size(166, 22)
        Me.sel30.Text = "예비신입생로그인"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(163, 6)
        '
        'sel40
        '
        Me.sel40.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.sel40.ForeColor = System.Drawing.Color.Black
        Me.sel40.Name = "sel40"
        Me.sel40.Size = New System.Drawing.Size(166, 22)
        Me.sel40.Text = "진급관리"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(163, 6)
        Me.ToolStripSeparator7.Visible = False
        '
        'Form_2start
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1544, 915)
        Me.Controls.Add(Me.Panel_OutLine)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1024, 768)
        Me.Name = "Form_2start"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "투게더알리미"
        Me.hs.ResumeLayout(False)
        Me.스케줄.ResumeLayout(False)
        Me.Panel_Ttile.ResumeLayout(False)
        Me.Panel_Ttile.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.MYINFO.ResumeLayout(False)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Title, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Max, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Min, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Icon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.행동발달.ResumeLayout(False)
        Me.행동발달.PerformLayout()
        Me.Panel_OutLine.ResumeLayout(False)
        Me.교과발달.ResumeLayout(False)
        Me.교과발달.PerformLayout()
        CType(Me.Fp2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Fp2_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.Fp1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Fp1_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.창의적.ResumeLayout(False)
        Me.창의적.PerformLayout()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MAIN.ResumeLayout(False)
        Me.MAIN.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Lower.ResumeLayout(False)
        Me.Panel_Lower.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Jin.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
