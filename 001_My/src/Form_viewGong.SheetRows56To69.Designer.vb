Partial Class Form_viewGong
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart7()

        Dim TextCellType172 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType173 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType174 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType175 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType176 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType177 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType178 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType179 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType180 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType181 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType182 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType183 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType184 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType185 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType186 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType187 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType188 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType189 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType190 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType191 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType192 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType193 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType194 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType195 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType196 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType197 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType198 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType199 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType200 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType201 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType202 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType203 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType204 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType205 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType206 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType207 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType208 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType209 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType210 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType211 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType212 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType213 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType214 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType215 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType216 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType217 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType218 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType219 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType220 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType221 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim TextCellType222 As New FarPoint.Win.Spread.CellType.TextCellType
        Me.Fp1_Sheet1.Cells.Get(56, 3).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType172, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType172, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(56, 4).CellType = TextCellType172
        Me.Fp1_Sheet1.Cells.Get(56, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(56, 4).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(56, 4).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(56, 4).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(56, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(56, 5).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(56, 5).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(56, 5).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType173, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType173, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(57, 0).CellType = TextCellType173
        Me.Fp1_Sheet1.Cells.Get(57, 0).Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Fp1_Sheet1.Cells.Get(57, 0).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(57, 0).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(57, 0).Locked = False
        Me.Fp1_Sheet1.Cells.Get(57, 0).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(57, 0).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        CType(TextCellType174, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType174.MaxLength = 2550
        TextCellType174.Multiline = True
        CType(TextCellType174, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(57, 1).CellType = TextCellType174
        Me.Fp1_Sheet1.Cells.Get(57, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(57, 1).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(57, 1).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(57, 1).Locked = False
        Me.Fp1_Sheet1.Cells.Get(57, 1).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(57, 1).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        Me.Fp1_Sheet1.Cells.Get(57, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(57, 2).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(57, 2).Locked = False
        Me.Fp1_Sheet1.Cells.Get(57, 2).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        CType(TextCellType175, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType175.MaxLength = 2550
        TextCellType175.Multiline = True
        CType(TextCellType175, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(57, 3).CellType = TextCellType175
        Me.Fp1_Sheet1.Cells.Get(57, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(57, 3).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(57, 3).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(57, 3).Locked = False
        Me.Fp1_Sheet1.Cells.Get(57, 3).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(57, 3).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        CType(TextCellType176, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType176, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(57, 4).CellType = TextCellType176
        Me.Fp1_Sheet1.Cells.Get(57, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(57, 4).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(57, 4).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(57, 4).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(57, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(57, 5).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(57, 5).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(57, 5).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType177, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType177, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(58, 0).CellType = TextCellType177
        Me.Fp1_Sheet1.Cells.Get(58, 0).Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Fp1_Sheet1.Cells.Get(58, 0).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(58, 0).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(58, 0).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType178, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType178.MaxLength = 2550
        TextCellType178.Multiline = True
        CType(TextCellType178, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(58, 1).CellType = TextCellType178
        Me.Fp1_Sheet1.Cells.Get(58, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(58, 1).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(58, 1).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(58, 1).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(58, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(58, 2).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        CType(TextCellType179, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType179.MaxLength = 2550
        TextCellType179.Multiline = True
        CType(TextCellType179, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(58, 3).CellType = TextCellType179
        Me.Fp1_Sheet1.Cells.Get(58, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(58, 3).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(58, 3).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(58, 3).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType180, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType180, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(58, 4).CellType = TextCellType180
        Me.Fp1_Sheet1.Cells.Get(58, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(58, 4).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(58, 4).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(58, 4).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(58, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(58, 5).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(58, 5).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(58, 5).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType181, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType181, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(59, 0).CellType = TextCellType181
        Me.Fp1_Sheet1.Cells.Get(59, 0).Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Fp1_Sheet1.Cells.Get(59, 0).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(59, 0).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(59, 0).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType182, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType182.MaxLength = 2550
        TextCellType182.Multiline = True
        CType(TextCellType182, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(59, 1).CellType = TextCellType182
        Me.Fp1_Sheet1.Cells.Get(59, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(59, 1).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(59, 1).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(59, 1).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(59, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(59, 2).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        CType(TextCellType183, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType183.MaxLength = 2550
        TextCellType183.Multiline = True
        CType(TextCellType183, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(59, 3).CellType = TextCellType183
        Me.Fp1_Sheet1.Cells.Get(59, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(59, 3).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(59, 3).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(59, 3).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType184, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType184, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(59, 4).CellType = TextCellType184
        Me.Fp1_Sheet1.Cells.Get(59, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(59, 4).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(59, 4).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(59, 4).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(59, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(59, 5).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(59, 5).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(59, 5).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType185, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType185, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(60, 0).CellType = TextCellType185
        Me.Fp1_Sheet1.Cells.Get(60, 0).Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Fp1_Sheet1.Cells.Get(60, 0).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(60, 0).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(60, 0).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType186, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType186.MaxLength = 2550
        TextCellType186.Multiline = True
        CType(TextCellType186, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(60, 1).CellType = TextCellType186
        Me.Fp1_Sheet1.Cells.Get(60, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(60, 1).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(60, 1).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(60, 1).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(60, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(60, 2).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        CType(TextCellType187, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType187.MaxLength = 2550
        TextCellType187.Multiline = True
        CType(TextCellType187, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(60, 3).CellType = TextCellType187
        Me.Fp1_Sheet1.Cells.Get(60, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(60, 3).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(60, 3).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(60, 3).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType188, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType188, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(60, 4).CellType = TextCellType188
        Me.Fp1_Sheet1.Cells.Get(60, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(60, 4).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(60, 4).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(60, 4).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(60, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(60, 5).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(60, 5).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(60, 5).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType189, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType189, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(61, 0).CellType = TextCellType189
        Me.Fp1_Sheet1.Cells.Get(61, 0).Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Fp1_Sheet1.Cells.Get(61, 0).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(61, 0).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(61, 0).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType190, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType190.MaxLength = 2550
        TextCellType190.Multiline = True
        CType(TextCellType190, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(61, 1).CellType = TextCellType190
        Me.Fp1_Sheet1.Cells.Get(61, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(61, 1).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(61, 1).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(61, 1).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(61, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(61, 2).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        CType(TextCellType191, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType191.MaxLength = 2550
        TextCellType191.Multiline = True
        CType(TextCellType191, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(61, 3).CellType = TextCellType191
        Me.Fp1_Sheet1.Cells.Get(61, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(61, 3).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(61, 3).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(61, 3).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType192, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType192, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(61, 4).CellType = TextCellType192
        Me.Fp1_Sheet1.Cells.Get(61, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(61, 4).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(61, 4).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(61, 4).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(61, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(61, 5).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(61, 5).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(61, 5).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType193, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType193, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(62, 0).CellType = TextCellType193
        Me.Fp1_Sheet1.Cells.Get(62, 0).Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Fp1_Sheet1.Cells.Get(62, 0).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(62, 0).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(62, 0).Locked = False
        Me.Fp1_Sheet1.Cells.Get(62, 0).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(62, 0).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        CType(TextCellType194, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType194.MaxLength = 2550
        TextCellType194.Multiline = True
        CType(TextCellType194, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(62, 1).CellType = TextCellType194
        Me.Fp1_Sheet1.Cells.Get(62, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(62, 1).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(62, 1).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(62, 1).Locked = False
        Me.Fp1_Sheet1.Cells.Get(62, 1).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(62, 1).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        Me.Fp1_Sheet1.Cells.Get(62, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(62, 2).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(62, 2).Locked = False
        Me.Fp1_Sheet1.Cells.Get(62, 2).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        CType(TextCellType195, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType195.MaxLength = 2550
        TextCellType195.Multiline = True
        CType(TextCellType195, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(62, 3).CellType = TextCellType195
        Me.Fp1_Sheet1.Cells.Get(62, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(62, 3).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(62, 3).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(62, 3).Locked = False
        Me.Fp1_Sheet1.Cells.Get(62, 3).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(62, 3).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        CType(TextCellType196, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType196, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(62, 4).CellType = TextCellType196
        Me.Fp1_Sheet1.Cells.Get(62, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(62, 4).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(62, 4).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(62, 4).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(62, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(62, 5).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(62, 5).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(62, 5).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType197, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType197, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(63, 0).CellType = TextCellType197
        Me.Fp1_Sheet1.Cells.Get(63, 0).Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Fp1_Sheet1.Cells.Get(63, 0).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(63, 0).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(63, 0).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType198, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType198.MaxLength = 2550
        TextCellType198.Multiline = True
        CType(TextCellType198, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(63, 1).CellType = TextCellType198
        Me.Fp1_Sheet1.Cells.Get(63, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(63, 1).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(63, 1).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(63, 1).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(63, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(63, 2).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        CType(TextCellType199, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType199.MaxLength = 2550
        TextCellType199.Multiline = True
        CType(TextCellType199, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(63, 3).CellType = TextCellType199
        Me.Fp1_Sheet1.Cells.Get(63, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(63, 3).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(63, 3).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(63, 3).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType200, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType200, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(63, 4).CellType = TextCellType200
        Me.Fp1_Sheet1.Cells.Get(63, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(63, 4).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(63, 4).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(63, 4).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(63, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(63, 5).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(63, 5).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(63, 5).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType201, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType201, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(64, 0).CellType = TextCellType201
        Me.Fp1_Sheet1.Cells.Get(64, 0).Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Fp1_Sheet1.Cells.Get(64, 0).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(64, 0).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(64, 0).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType202, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType202.MaxLength = 2550
        TextCellType202.Multiline = True
        CType(TextCellType202, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(64, 1).CellType = TextCellType202
        Me.Fp1_Sheet1.Cells.Get(64, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(64, 1).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(64, 1).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(64, 1).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(64, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(64, 2).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        CType(TextCellType203, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType203.MaxLength = 2550
        TextCellType203.Multiline = True
        CType(TextCellType203, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(64, 3).CellType = TextCellType203
        Me.Fp1_Sheet1.Cells.Get(64, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(64, 3).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(64, 3).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(64, 3).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType204, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType204, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(64, 4).CellType = TextCellType204
        Me.Fp1_Sheet1.Cells.Get(64, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(64, 4).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(64, 4).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(64, 4).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(64, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(64, 5).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(64, 5).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(64, 5).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType205, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType205, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(65, 0).CellType = TextCellType205
        Me.Fp1_Sheet1.Cells.Get(65, 0).Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Fp1_Sheet1.Cells.Get(65, 0).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(65, 0).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(65, 0).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType206, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType206.MaxLength = 2550
        TextCellType206.Multiline = True
        CType(TextCellType206, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(65, 1).CellType = TextCellType206
        Me.Fp1_Sheet1.Cells.Get(65, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(65, 1).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(65, 1).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(65, 1).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(65, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(65, 2).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        CType(TextCellType207, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType207.MaxLength = 2550
        TextCellType207.Multiline = True
        CType(TextCellType207, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(65, 3).CellType = TextCellType207
        Me.Fp1_Sheet1.Cells.Get(65, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(65, 3).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(65, 3).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(65, 3).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType208, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType208, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(65, 4).CellType = TextCellType208
        Me.Fp1_Sheet1.Cells.Get(65, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(65, 4).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(65, 4).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(65, 4).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(65, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(65, 5).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(65, 5).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(65, 5).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType209, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType209, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(66, 0).CellType = TextCellType209
        Me.Fp1_Sheet1.Cells.Get(66, 0).Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Fp1_Sheet1.Cells.Get(66, 0).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(66, 0).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(66, 0).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType210, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType210.MaxLength = 2550
        TextCellType210.Multiline = True
        CType(TextCellType210, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(66, 1).CellType = TextCellType210
        Me.Fp1_Sheet1.Cells.Get(66, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(66, 1).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(66, 1).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(66, 1).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(66, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(66, 2).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        CType(TextCellType211, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType211.MaxLength = 2550
        TextCellType211.Multiline = True
        CType(TextCellType211, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(66, 3).CellType = TextCellType211
        Me.Fp1_Sheet1.Cells.Get(66, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(66, 3).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(66, 3).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(66, 3).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType212, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType212, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(66, 4).CellType = TextCellType212
        Me.Fp1_Sheet1.Cells.Get(66, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(66, 4).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(66, 4).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(66, 4).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(66, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(66, 5).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(66, 5).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(66, 5).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType213, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType213, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(67, 0).CellType = TextCellType213
        Me.Fp1_Sheet1.Cells.Get(67, 0).Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Fp1_Sheet1.Cells.Get(67, 0).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(67, 0).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(67, 0).Locked = False
        Me.Fp1_Sheet1.Cells.Get(67, 0).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(67, 0).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        CType(TextCellType214, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType214.MaxLength = 2550
        TextCellType214.Multiline = True
        CType(TextCellType214, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(67, 1).CellType = TextCellType214
        Me.Fp1_Sheet1.Cells.Get(67, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(67, 1).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(67, 1).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(67, 1).Locked = False
        Me.Fp1_Sheet1.Cells.Get(67, 1).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(67, 1).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        Me.Fp1_Sheet1.Cells.Get(67, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(67, 2).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(67, 2).Locked = False
        Me.Fp1_Sheet1.Cells.Get(67, 2).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        CType(TextCellType215, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType215.MaxLength = 2550
        TextCellType215.Multiline = True
        CType(TextCellType215, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(67, 3).CellType = TextCellType215
        Me.Fp1_Sheet1.Cells.Get(67, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(67, 3).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(67, 3).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(67, 3).Locked = False
        Me.Fp1_Sheet1.Cells.Get(67, 3).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(67, 3).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        CType(TextCellType216, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType216, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(67, 4).CellType = TextCellType216
        Me.Fp1_Sheet1.Cells.Get(67, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(67, 4).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(67, 4).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(67, 4).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(67, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(67, 5).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(67, 5).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(67, 5).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType217, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType217, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(68, 0).CellType = TextCellType217
        Me.Fp1_Sheet1.Cells.Get(68, 0).Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Fp1_Sheet1.Cells.Get(68, 0).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(68, 0).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(68, 0).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType218, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType218.MaxLength = 2550
        TextCellType218.Multiline = True
        CType(TextCellType218, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(68, 1).CellType = TextCellType218
        Me.Fp1_Sheet1.Cells.Get(68, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(68, 1).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(68, 1).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(68, 1).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(68, 2).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(68, 2).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        CType(TextCellType219, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType219.MaxLength = 2550
        TextCellType219.Multiline = True
        CType(TextCellType219, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(68, 3).CellType = TextCellType219
        Me.Fp1_Sheet1.Cells.Get(68, 3).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(68, 3).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(68, 3).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(68, 3).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType220, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType220, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(68, 4).CellType = TextCellType220
        Me.Fp1_Sheet1.Cells.Get(68, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(68, 4).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(68, 4).HorizontalAlignment = CType(1, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(68, 4).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        Me.Fp1_Sheet1.Cells.Get(68, 5).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(68, 5).ForeColor = System.Drawing.Color.FromArgb(CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(68, 5).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(68, 5).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType221, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        CType(TextCellType221, FarPoint.Win.Spread.CellType.EditBaseCellType).StringTrim = System.Drawing.StringTrimming.EllipsisCharacter
        Me.Fp1_Sheet1.Cells.Get(69, 0).CellType = TextCellType221
        Me.Fp1_Sheet1.Cells.Get(69, 0).Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Fp1_Sheet1.Cells.Get(69, 0).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.Fp1_Sheet1.Cells.Get(69, 0).HorizontalAlignment = CType(2, FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.Fp1_Sheet1.Cells.Get(69, 0).VerticalAlignment = CType(2, FarPoint.Win.Spread.CellVerticalAlignment)
        CType(TextCellType222, FarPoint.Win.Spread.CellType.EditBaseCellType).AllowEditorVerticalAlign = True
        TextCellType222.MaxLength = 2550
        TextCellType222.Multiline = True
        CType(TextCellType222, FarPoint.Win.Spread.CellType.EditBaseCellType).WordWrap = True
        Me.Fp1_Sheet1.Cells.Get(69, 1).CellType = TextCellType222
        Me.Fp1_Sheet1.Cells.Get(69, 1).Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1_Sheet1.Cells.Get(69, 1).ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(188, Byte), Integer))
    End Sub

End Class
