<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Upload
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Upload))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Panel_OutLine = New System.Windows.Forms.Panel()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Button_03 = New System.Windows.Forms.Button()
        Me.Button_02 = New System.Windows.Forms.Button()
        Me.Button_01 = New System.Windows.Forms.Button()
        Me.Picture_01 = New System.Windows.Forms.PictureBox()
        Me.Grid_01 = New System.Windows.Forms.DataGridView()
        Me.Column_J01 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_J02 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_J03 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PictureBox_Close = New System.Windows.Forms.PictureBox()
        Me.Label_Title = New System.Windows.Forms.Label()
        Me.PictureBox_Title = New System.Windows.Forms.PictureBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Open_01 = New System.Windows.Forms.OpenFileDialog()
        Me.Panel_OutLine.SuspendLayout()
        CType(Me.Picture_01, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Grid_01, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Title, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel_OutLine
        '
        Me.Panel_OutLine.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_OutLine.BackColor = System.Drawing.Color.White
        Me.Panel_OutLine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_OutLine.Controls.Add(Me.Label21)
        Me.Panel_OutLine.Controls.Add(Me.Button_03)
        Me.Panel_OutLine.Controls.Add(Me.Button_02)
        Me.Panel_OutLine.Controls.Add(Me.Button_01)
        Me.Panel_OutLine.Controls.Add(Me.Picture_01)
        Me.Panel_OutLine.Controls.Add(Me.Grid_01)
        Me.Panel_OutLine.Controls.Add(Me.PictureBox_Close)
        Me.Panel_OutLine.Controls.Add(Me.Label_Title)
        Me.Panel_OutLine.Controls.Add(Me.PictureBox_Title)
        Me.Panel_OutLine.Controls.Add(Me.Panel2)
        Me.Panel_OutLine.Location = New System.Drawing.Point(0, 0)
        Me.Panel_OutLine.Name = "Panel_OutLine"
        Me.Panel_OutLine.Size = New System.Drawing.Size(654, 550)
        Me.Panel_OutLine.TabIndex = 102
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.Gray
        Me.Label21.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label21.Location = New System.Drawing.Point(75, 248)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(452, 21)
        Me.Label21.TabIndex = 2157
        Me.Label21.Text = "여러개의 파일을 마우스로 끌어 놓을 수 있습니다. (최대10개)"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Button_03
        '
        Me.Button_03.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_03.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button_03.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_03.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_03.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.Button_03.FlatAppearance.BorderSize = 0
        Me.Button_03.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_03.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_03.ForeColor = System.Drawing.Color.Black
        Me.Button_03.Location = New System.Drawing.Point(565, 481)
        Me.Button_03.Name = "Button_03"
        Me.Button_03.Size = New System.Drawing.Size(82, 34)
        Me.Button_03.TabIndex = 280
        Me.Button_03.Text = "확인"
        Me.Button_03.UseVisualStyleBackColor = False
        '
        'Button_02
        '
        Me.Button_02.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_02.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button_02.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_02.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_02.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.Button_02.FlatAppearance.BorderSize = 0
        Me.Button_02.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_02.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_02.ForeColor = System.Drawing.Color.Black
        Me.Button_02.Location = New System.Drawing.Point(172, 481)
        Me.Button_02.Name = "Button_02"
        Me.Button_02.Size = New System.Drawing.Size(82, 34)
        Me.Button_02.TabIndex = 279
        Me.Button_02.Text = "파일 삭제"
        Me.Button_02.UseVisualStyleBackColor = False
        '
        'Button_01
        '
        Me.Button_01.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_01.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button_01.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_01.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_01.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.Button_01.FlatAppearance.BorderSize = 0
        Me.Button_01.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_01.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button_01.ForeColor = System.Drawing.Color.Black
        Me.Button_01.Location = New System.Drawing.Point(10, 481)
        Me.Button_01.Name = "Button_01"
        Me.Button_01.Size = New System.Drawing.Size(156, 34)
        Me.Button_01.TabIndex = 278
        Me.Button_01.Text = "파일 추가 (최대10개)"
        Me.Button_01.UseVisualStyleBackColor = False
        '
        'Picture_01
        '
        Me.Picture_01.Image = CType(resources.GetObject("Picture_01.Image"), System.Drawing.Image)
        Me.Picture_01.Location = New System.Drawing.Point(650, 31)
        Me.Picture_01.Name = "Picture_01"
        Me.Picture_01.Size = New System.Drawing.Size(48, 48)
        Me.Picture_01.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture_01.TabIndex = 213
        Me.Picture_01.TabStop = False
        Me.Picture_01.Visible = False
        '
        'Grid_01
        '
        Me.Grid_01.AllowDrop = True
        Me.Grid_01.AllowUserToAddRows = False
        Me.Grid_01.AllowUserToDeleteRows = False
        Me.Grid_01.AllowUserToResizeColumns = False
        Me.Grid_01.AllowUserToResizeRows = False
        Me.Grid_01.BackgroundColor = System.Drawing.Color.White
        Me.Grid_01.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Grid_01.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.Grid_01.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.Grid_01.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Grid_01.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.Grid_01.ColumnHeadersHeight = 24
        Me.Grid_01.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.Grid_01.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column_J01, Me.Column_J02, Me.Column_J03})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.FormatProvider = New System.Globalization.CultureInfo("en-US")
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Grid_01.DefaultCellStyle = DataGridViewCellStyle2
        Me.Grid_01.EnableHeadersVisualStyles = False
        Me.Grid_01.Location = New System.Drawing.Point(4, 30)
        Me.Grid_01.Margin = New System.Windows.Forms.Padding(0)
        Me.Grid_01.Name = "Grid_01"
        Me.Grid_01.ReadOnly = True
        Me.Grid_01.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Grid_01.RowHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.Grid_01.RowHeadersVisible = False
        Me.Grid_01.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle3.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Grid_01.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.Grid_01.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Grid_01.RowTemplate.Height = 60
        Me.Grid_01.RowTemplate.ReadOnly = True
        Me.Grid_01.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Grid_01.Size = New System.Drawing.Size(643, 444)
        Me.Grid_01.TabIndex = 212
        Me.Grid_01.VirtualMode = True
        '
        'Column_J01
        '
        Me.Column_J01.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Column_J01.HeaderText = ""
        Me.Column_J01.Name = "Column_J01"
        Me.Column_J01.ReadOnly = True
        Me.Column_J01.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column_J01.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column_J01.Width = 80
        '
        'Column_J02
        '
        Me.Column_J02.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle4.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Column_J02.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column_J02.HeaderText = "파일 이름"
        Me.Column_J02.Name = "Column_J02"
        Me.Column_J02.ReadOnly = True
        Me.Column_J02.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column_J02.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column_J03
        '
        Me.Column_J03.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Column_J03.HeaderText = "파일 크기"
        Me.Column_J03.Name = "Column_J03"
        Me.Column_J03.ReadOnly = True
        Me.Column_J03.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column_J03.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'PictureBox_Close
        '
        Me.PictureBox_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox_Close.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox_Close.Image = Global.Resource_Messenger.닫기1
        Me.PictureBox_Close.Location = New System.Drawing.Point(632, 2)
        Me.PictureBox_Close.Name = "PictureBox_Close"
        Me.PictureBox_Close.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox_Close.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox_Close.TabIndex = 97
        Me.PictureBox_Close.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox_Close, "닫기")
        '
        'Label_Title
        '
        Me.Label_Title.AutoSize = True
        Me.Label_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.Label_Title.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Label_Title.ForeColor = System.Drawing.Color.White
        Me.Label_Title.Location = New System.Drawing.Point(4, 5)
        Me.Label_Title.Name = "Label_Title"
        Me.Label_Title.Size = New System.Drawing.Size(59, 15)
        Me.Label_Title.TabIndex = 95
        Me.Label_Title.Text = "파일 선택"
        '
        'PictureBox_Title
        '
        Me.PictureBox_Title.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.PictureBox_Title.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox_Title.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox_Title.Name = "PictureBox_Title"
        Me.PictureBox_Title.Size = New System.Drawing.Size(652, 25)
        Me.PictureBox_Title.TabIndex = 94
        Me.PictureBox_Title.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel2.BackgroundImage = Global.Resource_Messenger.받은쪽지_하단상태바
        Me.Panel2.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Panel2.Location = New System.Drawing.Point(0, 523)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(652, 25)
        Me.Panel2.TabIndex = 100
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 100
        Me.ToolTip1.ReshowDelay = 100
        '
        'Open_01
        '
        Me.Open_01.Filter = "모든 파일(*.*)|*.*"
        Me.Open_01.Multiselect = True
        Me.Open_01.Title = "첨부파일 선택"
        '
        'Form_Upload
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(654, 550)
        Me.Controls.Add(Me.Panel_OutLine)
        Me.DoubleBuffered = True
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "Form_Upload"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "파일 선택"
        Me.Panel_OutLine.ResumeLayout(False)
        Me.Panel_OutLine.PerformLayout()
        CType(Me.Picture_01, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Grid_01, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Title, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel_OutLine As Panel
    Friend WithEvents PictureBox_Close As PictureBox
    Friend WithEvents Label_Title As Label
    Friend WithEvents PictureBox_Title As PictureBox
    Friend WithEvents Panel2 As Panel
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Button_03 As Button
    Friend WithEvents Button_02 As Button
    Friend WithEvents Button_01 As Button
    Friend WithEvents Picture_01 As PictureBox
    Friend WithEvents Grid_01 As DataGridView
    Friend WithEvents Column_J01 As DataGridViewTextBoxColumn
    Friend WithEvents Column_J02 As DataGridViewTextBoxColumn
    Friend WithEvents Column_J03 As DataGridViewTextBoxColumn
    Friend WithEvents Open_01 As OpenFileDialog
    Friend WithEvents Label21 As Label
End Class
