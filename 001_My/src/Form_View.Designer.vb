<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_View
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
        Dim FlatFocusIndicatorRenderer1 As FarPoint.Win.Spread.FlatFocusIndicatorRenderer = New FarPoint.Win.Spread.FlatFocusIndicatorRenderer()
        Dim FlatScrollBarRenderer1 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Dim FlatScrollBarRenderer2 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer()
        Me.Panel_Out = New System.Windows.Forms.Panel()
        Me.Panel_Main = New System.Windows.Forms.Panel()
        Me.Fp_A01 = New FarPoint.Win.Spread.FpSpread()
        Me.Sheet_A01 = New FarPoint.Win.Spread.SheetView()
        Me.Picture_01 = New System.Windows.Forms.PictureBox()
        Me.Label_01 = New System.Windows.Forms.Label()
        Me.Panel_Low = New System.Windows.Forms.Panel()
        Me.Label_Info = New System.Windows.Forms.Label()
        Me.Panel_Title = New System.Windows.Forms.Panel()
        Me.Label_Title = New System.Windows.Forms.Label()
        Me.Panel_Out.SuspendLayout()
        Me.Panel_Main.SuspendLayout()
        CType(Me.Fp_A01, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet_A01, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture_01, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Low.SuspendLayout()
        Me.Panel_Title.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_Out
        '
        Me.Panel_Out.BackColor = System.Drawing.Color.White
        Me.Panel_Out.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_Out.Controls.Add(Me.Panel_Main)
        Me.Panel_Out.Controls.Add(Me.Panel_Low)
        Me.Panel_Out.Controls.Add(Me.Panel_Title)
        Me.Panel_Out.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Out.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Out.Name = "Panel_Out"
        Me.Panel_Out.Size = New System.Drawing.Size(384, 556)
        Me.Panel_Out.TabIndex = 102
        '
        'Panel_Main
        '
        Me.Panel_Main.BackColor = System.Drawing.Color.White
        Me.Panel_Main.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel_Main.Controls.Add(Me.Fp_A01)
        Me.Panel_Main.Controls.Add(Me.Picture_01)
        Me.Panel_Main.Controls.Add(Me.Label_01)
        Me.Panel_Main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Main.Location = New System.Drawing.Point(0, 30)
        Me.Panel_Main.Name = "Panel_Main"
        Me.Panel_Main.Size = New System.Drawing.Size(382, 499)
        Me.Panel_Main.TabIndex = 102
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
        FlatScrollBarRenderer1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Fp_A01.HorizontalScrollBar.Renderer = FlatScrollBarRenderer1
        Me.Fp_A01.HorizontalScrollBar.TabIndex = 402
        Me.Fp_A01.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.Fp_A01.Location = New System.Drawing.Point(7, 48)
        Me.Fp_A01.Name = "Fp_A01"
        Me.Fp_A01.PaintSelectionHeader = False
        Me.Fp_A01.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.Sheet_A01})
        Me.Fp_A01.Size = New System.Drawing.Size(368, 408)
        Me.Fp_A01.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Office2013
        Me.Fp_A01.TabIndex = 2057
        Me.Fp_A01.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.Fp_A01.VerticalScrollBar.Name = ""
        FlatScrollBarRenderer2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Fp_A01.VerticalScrollBar.Renderer = FlatScrollBarRenderer2
        Me.Fp_A01.VerticalScrollBar.TabIndex = 403
        Me.Fp_A01.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'Sheet_A01
        '
        Me.Sheet_A01.Reset()
        Me.Sheet_A01.SheetName = "Sheet1"
        Me.Sheet_A01.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        '그리드의 기본 설정은 이전 버전과의 호환을 위해 행이나 열 머리글이 없습니다.
        '다음 코드 줄을 삭제하여 해당 문제를 해결할 수 있습니다.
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
        Me.Sheet_A01.RowHeader.Visible = False
        Me.Sheet_A01.Rows.Default.Height = 26.0!
        Me.Sheet_A01.Rows.Default.Resizable = False
        Me.Sheet_A01.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.Single
        Me.Sheet_A01.SheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.Sheet_A01.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.Sheet_A01.SheetCornerStyle.Parent = "CornerHeaderFlat"
        Me.Sheet_A01.SheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.Sheet_A01.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'Picture_01
        '
        Me.Picture_01.Location = New System.Drawing.Point(6, 8)
        Me.Picture_01.Name = "Picture_01"
        Me.Picture_01.Size = New System.Drawing.Size(32, 32)
        Me.Picture_01.TabIndex = 173
        Me.Picture_01.TabStop = False
        '
        'Label_01
        '
        Me.Label_01.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_01.AutoSize = True
        Me.Label_01.BackColor = System.Drawing.Color.Transparent
        Me.Label_01.ForeColor = System.Drawing.Color.Black
        Me.Label_01.Location = New System.Drawing.Point(44, 18)
        Me.Label_01.Name = "Label_01"
        Me.Label_01.Size = New System.Drawing.Size(101, 12)
        Me.Label_01.TabIndex = 106
        Me.Label_01.Text = "대상별 확정 여부 "
        '
        'Panel_Low
        '
        Me.Panel_Low.BackColor = System.Drawing.Color.Black
        Me.Panel_Low.BackgroundImage = Global.Resource_Messenger.닫기1
        Me.Panel_Low.Controls.Add(Me.Label_Info)
        Me.Panel_Low.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_Low.Location = New System.Drawing.Point(0, 529)
        Me.Panel_Low.Name = "Panel_Low"
        Me.Panel_Low.Size = New System.Drawing.Size(382, 25)
        Me.Panel_Low.TabIndex = 101
        '
        'Label_Info
        '
        Me.Label_Info.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Info.AutoSize = True
        Me.Label_Info.BackColor = System.Drawing.Color.Transparent
        Me.Label_Info.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_Info.ForeColor = System.Drawing.Color.Black
        Me.Label_Info.Location = New System.Drawing.Point(5, 7)
        Me.Label_Info.Name = "Label_Info"
        Me.Label_Info.Size = New System.Drawing.Size(25, 12)
        Me.Label_Info.TabIndex = 105
        Me.Label_Info.Text = "     "
        '
        'Panel_Title
        '
        Me.Panel_Title.BackColor = System.Drawing.Color.Black
        Me.Panel_Title.BackgroundImage = Global.Resource_Messenger.닫기1
        Me.Panel_Title.Controls.Add(Me.Label_Title)
        Me.Panel_Title.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Title.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Title.Name = "Panel_Title"
        Me.Panel_Title.Size = New System.Drawing.Size(382, 30)
        Me.Panel_Title.TabIndex = 99
        '
        'Label_Title
        '
        Me.Label_Title.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Title.AutoSize = True
        Me.Label_Title.BackColor = System.Drawing.Color.Transparent
        Me.Label_Title.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_Title.ForeColor = System.Drawing.Color.White
        Me.Label_Title.Location = New System.Drawing.Point(6, 9)
        Me.Label_Title.Name = "Label_Title"
        Me.Label_Title.Size = New System.Drawing.Size(57, 12)
        Me.Label_Title.TabIndex = 95
        Me.Label_Title.Text = "확정 정보"
        '
        'Form_View
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(384, 556)
        Me.Controls.Add(Me.Panel_Out)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_View"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.Text = "확정 정보"
        Me.Panel_Out.ResumeLayout(False)
        Me.Panel_Main.ResumeLayout(False)
        Me.Panel_Main.PerformLayout()
        CType(Me.Fp_A01, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet_A01, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture_01, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Low.ResumeLayout(False)
        Me.Panel_Low.PerformLayout()
        Me.Panel_Title.ResumeLayout(False)
        Me.Panel_Title.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel_Out As Windows.Forms.Panel
    Friend WithEvents Label_Title As Windows.Forms.Label
    Friend WithEvents Panel_Title As Windows.Forms.Panel
    Friend WithEvents Panel_Low As Windows.Forms.Panel
    Friend WithEvents Label_Info As Windows.Forms.Label
    Friend WithEvents Panel_Main As Windows.Forms.Panel
    Friend WithEvents Label_01 As Windows.Forms.Label
    Friend WithEvents Picture_01 As Windows.Forms.PictureBox
    Private WithEvents Fp_A01 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents Sheet_A01 As FarPoint.Win.Spread.SheetView
End Class
