Namespace Forms
Partial Public Class HangsaGradeForm
    Inherits EduXtraForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.btnHwpForm1 = New System.Windows.Forms.Button()
        Me.btn관련영역현황 = New System.Windows.Forms.Button()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.cboGrade = New System.Windows.Forms.ComboBox()
        Me.filterPanel = New System.Windows.Forms.Panel()
        Me.btnLoadLastYear = New System.Windows.Forms.Button()
        Me.btn교육과정편집 = New System.Windows.Forms.Button()
        Me.btn연간시간표 = New System.Windows.Forms.Button()
        Me.btnSisuTable = New System.Windows.Forms.Button()
        Me.gridPanel = New System.Windows.Forms.Panel()
        Me.Grid = New FarPoint.Win.Spread.FpSpread()
        Me.toolbarPanel = New System.Windows.Forms.Panel()
        Me.btnAddRow = New System.Windows.Forms.Button()
        Me.btnSortDate = New System.Windows.Forms.Button()
        Me.btnRowCopy = New System.Windows.Forms.Button()
        Me.btnRowPaste = New System.Windows.Forms.Button()
        Me.btnRowUp = New System.Windows.Forms.Button()
        Me.btnRowDown = New System.Windows.Forms.Button()
        Me.chkSimple = New System.Windows.Forms.CheckBox()
        Me.chk달력 = New System.Windows.Forms.CheckBox()
        Me.chk시수 = New System.Windows.Forms.CheckBox()
        Me.btnDelRow = New System.Windows.Forms.Button()
        Me.btnUndo = New System.Windows.Forms.Button()
        Me.lblRestoreCount = New System.Windows.Forms.Label()
        Me.btnRedo = New System.Windows.Forms.Button()
        Me.btnRefOther = New System.Windows.Forms.Button()
        Me.btnRestore = New System.Windows.Forms.Button()
        Me.btnShareLive = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.lblGrip = New System.Windows.Forms.Label()
        Me.footerLabel = New System.Windows.Forms.Label()
        Me.inputFormPanel = New System.Windows.Forms.Panel()
        Me.lblInputDate = New System.Windows.Forms.Label()
        Me.dpInputDate = New DevExpress.XtraEditors.DateEdit()
        Me.lblInputDayCap = New System.Windows.Forms.Label()
        Me.lblInputDayVal = New System.Windows.Forms.Label()
        Me.lblInputEvent = New System.Windows.Forms.Label()
        Me.txtInputEvent = New System.Windows.Forms.TextBox()
        Me.lblInputStart = New System.Windows.Forms.Label()
        Me.cboInputStart = New System.Windows.Forms.ComboBox()
        Me.lblInputEnd = New System.Windows.Forms.Label()
        Me.cboInputEnd = New System.Windows.Forms.ComboBox()
        Me.lblInputSubject = New System.Windows.Forms.Label()
        Me.cboInputSubject = New System.Windows.Forms.ComboBox()
        Me.lblInputArea = New System.Windows.Forms.Label()
        Me.cboInputArea = New System.Windows.Forms.ComboBox()
        Me.lblInputTopic = New System.Windows.Forms.Label()
        Me.txtInputTopic = New System.Windows.Forms.TextBox()
        Me.lblInputRel1 = New System.Windows.Forms.Label()
        Me.cboInputRel1 = New System.Windows.Forms.ComboBox()
        Me.lblInputRel2 = New System.Windows.Forms.Label()
        Me.cboInputRel2 = New System.Windows.Forms.ComboBox()
        Me.lblInputRel3 = New System.Windows.Forms.Label()
        Me.cboInputRel3 = New System.Windows.Forms.ComboBox()
        Me.lblInputDept = New System.Windows.Forms.Label()
        Me.cboInputDept = New System.Windows.Forms.ComboBox()
        Me.lblInputNote = New System.Windows.Forms.Label()
        Me.txtInputNote = New System.Windows.Forms.TextBox()
        Me.btnToggleDetail = New System.Windows.Forms.Button()
        Me.btnInputClear = New System.Windows.Forms.Button()
        Me.btnInputAdd = New System.Windows.Forms.Button()
        Me.headerPanel.SuspendLayout()
        Me.filterPanel.SuspendLayout()
        Me.inputFormPanel.SuspendLayout()
        Me.gridPanel.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dpInputDate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.toolbarPanel.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = EasyEduColors.HeaderBg
        Me.headerPanel.Controls.Add(Me.btnHwpForm1)
        Me.headerPanel.Controls.Add(Me.btn연간시간표)
        Me.headerPanel.Controls.Add(Me.btn교육과정편집)
        Me.headerPanel.Controls.Add(Me.btn관련영역현황)
        Me.headerPanel.Controls.Add(Me.btnLoadLastYear)
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Controls.Add(Me.cboGrade)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1632, 62)
        Me.headerPanel.TabIndex = 0
        '
        'btnHwpForm1
        '
        Me.btnHwpForm1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHwpForm1.BackColor = System.Drawing.Color.White
        Me.btnHwpForm1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHwpForm1.FlatAppearance.BorderSize = 0
        Me.btnHwpForm1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnHwpForm1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHwpForm1.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnHwpForm1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(171, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.btnHwpForm1.Location = New System.Drawing.Point(1551, 5)
        Me.btnHwpForm1.Name = "btnHwpForm1"
        Me.btnHwpForm1.Size = New System.Drawing.Size(52, 52)
        Me.btnHwpForm1.TabIndex = 1
        Me.btnHwpForm1.Text = "출력"
        Me.btnHwpForm1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHwpForm1.UseVisualStyleBackColor = False
        '
        'headerLabel
        '
        Me.headerLabel.BackColor = System.Drawing.Color.Transparent
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(16, 0)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(210, 62)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = "학년 행사"
        Me.headerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboGrade
        '
        Me.cboGrade.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGrade.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.cboGrade.Location = New System.Drawing.Point(232, 14)
        Me.cboGrade.Name = "cboGrade"
        Me.cboGrade.Size = New System.Drawing.Size(104, 34)
        Me.cboGrade.TabIndex = 99
        Me.cboGrade.Visible = False
        '
        'filterPanel
        '
        Me.filterPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.filterPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.filterPanel.Location = New System.Drawing.Point(0, 48)
        Me.filterPanel.Name = "filterPanel"
        Me.filterPanel.Size = New System.Drawing.Size(1632, 50)
        Me.filterPanel.TabIndex = 1
        '
        'btnSisuTable
        '
        Me.btnSisuTable.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnSisuTable.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSisuTable.FlatAppearance.BorderSize = 0
        Me.btnSisuTable.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnSisuTable.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSisuTable.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSisuTable.ForeColor = System.Drawing.Color.White
        Me.btnSisuTable.Location = New System.Drawing.Point(12, 10)
        Me.btnSisuTable.Name = "btnSisuTable"
        Me.btnSisuTable.Size = New System.Drawing.Size(100, 30)
        Me.btnSisuTable.TabIndex = 7
        Me.btnSisuTable.Text = "시수배정표"
        Me.btnSisuTable.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSisuTable.UseVisualStyleBackColor = False
        Me.btnSisuTable.Visible = False
        '
        'btn연간시간표
        '
        Me.btn연간시간표.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.btn연간시간표.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn연간시간표.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btn연간시간표.FlatAppearance.BorderSize = 1
        Me.btn연간시간표.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn연간시간표.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btn연간시간표.ForeColor = System.Drawing.Color.White
        Me.btn연간시간표.Location = New System.Drawing.Point(240, 16)
        Me.btn연간시간표.Name = "btn연간시간표"
        Me.btn연간시간표.Size = New System.Drawing.Size(110, 30)
        Me.btn연간시간표.TabIndex = 8
        Me.btn연간시간표.Text = "연간시간표"
        Me.btn연간시간표.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn연간시간표.UseVisualStyleBackColor = False
        '
        'btn교육과정편집
        '
        Me.btn교육과정편집.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.btn교육과정편집.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn교육과정편집.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btn교육과정편집.FlatAppearance.BorderSize = 1
        Me.btn교육과정편집.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn교육과정편집.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btn교육과정편집.ForeColor = System.Drawing.Color.White
        Me.btn교육과정편집.Location = New System.Drawing.Point(360, 16)
        Me.btn교육과정편집.Name = "btn교육과정편집"
        Me.btn교육과정편집.Size = New System.Drawing.Size(110, 30)
        Me.btn교육과정편집.TabIndex = 9
        Me.btn교육과정편집.Text = "교육과정편집"
        Me.btn교육과정편집.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn교육과정편집.UseVisualStyleBackColor = False
        '
        'btnLoadLastYear
        '
        Me.btnLoadLastYear.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.btnLoadLastYear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnLoadLastYear.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btnLoadLastYear.FlatAppearance.BorderSize = 1
        Me.btnLoadLastYear.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(25, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.btnLoadLastYear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoadLastYear.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnLoadLastYear.ForeColor = System.Drawing.Color.White
        Me.btnLoadLastYear.Location = New System.Drawing.Point(620, 16)
        Me.btnLoadLastYear.Name = "btnLoadLastYear"
        Me.btnLoadLastYear.Size = New System.Drawing.Size(130, 30)
        Me.btnLoadLastYear.TabIndex = 10
        Me.btnLoadLastYear.Text = "전년도 가져오기"
        Me.btnLoadLastYear.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnLoadLastYear.UseVisualStyleBackColor = False
        '
        'btn관련영역현황
        '
        Me.btn관련영역현황.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.btn관련영역현황.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn관련영역현황.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btn관련영역현황.FlatAppearance.BorderSize = 1
        Me.btn관련영역현황.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(25, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.btn관련영역현황.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn관련영역현황.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btn관련영역현황.ForeColor = System.Drawing.Color.White
        Me.btn관련영역현황.Location = New System.Drawing.Point(480, 16)
        Me.btn관련영역현황.Name = "btn관련영역현황"
        Me.btn관련영역현황.Size = New System.Drawing.Size(130, 30)
        Me.btn관련영역현황.TabIndex = 11
        Me.btn관련영역현황.Text = "관련영역시수확인"
        Me.btn관련영역현황.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn관련영역현황.UseVisualStyleBackColor = False
        '
        'inputFormPanel
        '
        Me.inputFormPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.inputFormPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.inputFormPanel.Controls.Add(Me.lblInputDate)
        Me.inputFormPanel.Controls.Add(Me.dpInputDate)
        Me.inputFormPanel.Controls.Add(Me.lblInputDayCap)
        Me.inputFormPanel.Controls.Add(Me.lblInputDayVal)
        Me.inputFormPanel.Controls.Add(Me.lblInputEvent)
        Me.inputFormPanel.Controls.Add(Me.txtInputEvent)
        Me.inputFormPanel.Controls.Add(Me.lblInputStart)
        Me.inputFormPanel.Controls.Add(Me.cboInputStart)
        Me.inputFormPanel.Controls.Add(Me.lblInputEnd)
        Me.inputFormPanel.Controls.Add(Me.cboInputEnd)
        Me.inputFormPanel.Controls.Add(Me.lblInputSubject)
        Me.inputFormPanel.Controls.Add(Me.cboInputSubject)
        Me.inputFormPanel.Controls.Add(Me.lblInputArea)
        Me.inputFormPanel.Controls.Add(Me.cboInputArea)
        Me.inputFormPanel.Controls.Add(Me.lblInputTopic)
        Me.inputFormPanel.Controls.Add(Me.txtInputTopic)
        Me.inputFormPanel.Controls.Add(Me.lblInputRel1)
        Me.inputFormPanel.Controls.Add(Me.cboInputRel1)
        Me.inputFormPanel.Controls.Add(Me.lblInputRel2)
        Me.inputFormPanel.Controls.Add(Me.cboInputRel2)
        Me.inputFormPanel.Controls.Add(Me.lblInputRel3)
        Me.inputFormPanel.Controls.Add(Me.cboInputRel3)
        Me.inputFormPanel.Controls.Add(Me.lblInputDept)
        Me.inputFormPanel.Controls.Add(Me.cboInputDept)
        Me.inputFormPanel.Controls.Add(Me.lblInputNote)
        Me.inputFormPanel.Controls.Add(Me.txtInputNote)
        Me.inputFormPanel.Controls.Add(Me.btnToggleDetail)
        Me.inputFormPanel.Controls.Add(Me.btnInputClear)
        Me.inputFormPanel.Controls.Add(Me.btnInputAdd)
        Me.inputFormPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.inputFormPanel.Location = New System.Drawing.Point(0, 88)
        Me.inputFormPanel.Name = "inputFormPanel"
        Me.inputFormPanel.Size = New System.Drawing.Size(1632, 184)
        Me.inputFormPanel.TabIndex = 2
        Me.inputFormPanel.Visible = False
        '
        'lblInputDate
        '
        Me.lblInputDate.AutoSize = True
        Me.lblInputDate.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputDate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputDate.Location = New System.Drawing.Point(16, 10)
        Me.lblInputDate.Name = "lblInputDate"
        Me.lblInputDate.Size = New System.Drawing.Size(40, 20)
        Me.lblInputDate.Text = "날짜"
        '
        'dpInputDate
        '
        Me.dpInputDate.EditValue = Nothing
        Me.dpInputDate.Properties.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.dpInputDate.Properties.Appearance.Options.UseFont = True
        Me.dpInputDate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dpInputDate.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dpInputDate.Properties.DisplayFormat.FormatString = "yyyy.MM.dd"
        Me.dpInputDate.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.dpInputDate.Properties.EditFormat.FormatString = "yyyy.MM.dd"
        Me.dpInputDate.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.dpInputDate.Properties.Mask.EditMask = "yyyy.MM.dd"
        Me.dpInputDate.Location = New System.Drawing.Point(14, 44)
        Me.dpInputDate.Name = "dpInputDate"
        Me.dpInputDate.Size = New System.Drawing.Size(210, 32)
        '
        'lblInputDayCap
        '
        Me.lblInputDayCap.AutoSize = True
        Me.lblInputDayCap.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputDayCap.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputDayCap.Location = New System.Drawing.Point(237, 10)
        Me.lblInputDayCap.Name = "lblInputDayCap"
        Me.lblInputDayCap.Size = New System.Drawing.Size(40, 20)
        Me.lblInputDayCap.Text = "요일"
        '
        'lblInputDayVal
        '
        Me.lblInputDayVal.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.lblInputDayVal.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblInputDayVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblInputDayVal.Location = New System.Drawing.Point(235, 46)
        Me.lblInputDayVal.Name = "lblInputDayVal"
        Me.lblInputDayVal.Size = New System.Drawing.Size(60, 28)
        Me.lblInputDayVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblInputEvent
        '
        Me.lblInputEvent.AutoSize = True
        Me.lblInputEvent.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputEvent.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputEvent.Location = New System.Drawing.Point(307, 10)
        Me.lblInputEvent.Name = "lblInputEvent"
        Me.lblInputEvent.Text = "행사명"
        '
        'txtInputEvent
        '
        Me.txtInputEvent.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.txtInputEvent.Location = New System.Drawing.Point(305, 44)
        Me.txtInputEvent.MaxLength = 12
        Me.txtInputEvent.Name = "txtInputEvent"
        Me.txtInputEvent.Size = New System.Drawing.Size(280, 31)
        '
        'lblInputStart
        '
        Me.lblInputStart.AutoSize = True
        Me.lblInputStart.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputStart.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputStart.Location = New System.Drawing.Point(597, 10)
        Me.lblInputStart.Name = "lblInputStart"
        Me.lblInputStart.Text = "시작"
        '
        'cboInputStart
        '
        Me.cboInputStart.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboInputStart.FormattingEnabled = True
        Me.cboInputStart.Items.AddRange(New Object() {"1교시", "2교시", "3교시", "4교시", "5교시", "6교시", "7교시", "8교시"})
        Me.cboInputStart.Location = New System.Drawing.Point(595, 44)
        Me.cboInputStart.Name = "cboInputStart"
        Me.cboInputStart.Size = New System.Drawing.Size(105, 29)
        '
        'lblInputEnd
        '
        Me.lblInputEnd.AutoSize = True
        Me.lblInputEnd.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputEnd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputEnd.Location = New System.Drawing.Point(712, 10)
        Me.lblInputEnd.Name = "lblInputEnd"
        Me.lblInputEnd.Text = "종료"
        '
        'cboInputEnd
        '
        Me.cboInputEnd.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboInputEnd.FormattingEnabled = True
        Me.cboInputEnd.Items.AddRange(New Object() {"1교시", "2교시", "3교시", "4교시", "5교시", "6교시", "7교시", "8교시"})
        Me.cboInputEnd.Location = New System.Drawing.Point(710, 44)
        Me.cboInputEnd.Name = "cboInputEnd"
        Me.cboInputEnd.Size = New System.Drawing.Size(105, 29)
        '
        'lblInputSubject
        '
        Me.lblInputSubject.AutoSize = True
        Me.lblInputSubject.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputSubject.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputSubject.Location = New System.Drawing.Point(827, 10)
        Me.lblInputSubject.Name = "lblInputSubject"
        Me.lblInputSubject.Text = "적용과목"
        '
        'cboInputSubject
        '
        Me.cboInputSubject.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboInputSubject.FormattingEnabled = True
        Me.cboInputSubject.Location = New System.Drawing.Point(825, 44)
        Me.cboInputSubject.Name = "cboInputSubject"
        Me.cboInputSubject.Size = New System.Drawing.Size(160, 29)
        '
        'lblInputArea
        '
        Me.lblInputArea.AutoSize = True
        Me.lblInputArea.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputArea.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputArea.Location = New System.Drawing.Point(997, 10)
        Me.lblInputArea.Name = "lblInputArea"
        Me.lblInputArea.Text = "영역(과목)"
        '
        'cboInputArea
        '
        Me.cboInputArea.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboInputArea.FormattingEnabled = True
        Me.cboInputArea.Items.AddRange(New Object() {"", "자율자치활동", "동아리활동", "진로활동"})
        Me.cboInputArea.Location = New System.Drawing.Point(995, 44)
        Me.cboInputArea.Name = "cboInputArea"
        Me.cboInputArea.Size = New System.Drawing.Size(160, 29)
        '
        'lblInputTopic
        '
        Me.lblInputTopic.AutoSize = True
        Me.lblInputTopic.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputTopic.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputTopic.Location = New System.Drawing.Point(16, 92)
        Me.lblInputTopic.Name = "lblInputTopic"
        Me.lblInputTopic.Text = "학습주제"
        '
        'txtInputTopic
        '
        Me.txtInputTopic.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.txtInputTopic.Location = New System.Drawing.Point(14, 126)
        Me.txtInputTopic.Name = "txtInputTopic"
        Me.txtInputTopic.Size = New System.Drawing.Size(280, 31)
        '
        'lblInputRel1
        '
        Me.lblInputRel1.AutoSize = True
        Me.lblInputRel1.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputRel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputRel1.Location = New System.Drawing.Point(306, 92)
        Me.lblInputRel1.Name = "lblInputRel1"
        Me.lblInputRel1.Text = "관련영역1"
        '
        'cboInputRel1
        '
        Me.cboInputRel1.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboInputRel1.FormattingEnabled = True
        Me.cboInputRel1.Location = New System.Drawing.Point(304, 126)
        Me.cboInputRel1.Name = "cboInputRel1"
        Me.cboInputRel1.Size = New System.Drawing.Size(165, 29)
        '
        'lblInputRel2
        '
        Me.lblInputRel2.AutoSize = True
        Me.lblInputRel2.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputRel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputRel2.Location = New System.Drawing.Point(481, 92)
        Me.lblInputRel2.Name = "lblInputRel2"
        Me.lblInputRel2.Text = "관련영역2"
        '
        'cboInputRel2
        '
        Me.cboInputRel2.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboInputRel2.FormattingEnabled = True
        Me.cboInputRel2.Location = New System.Drawing.Point(479, 126)
        Me.cboInputRel2.Name = "cboInputRel2"
        Me.cboInputRel2.Size = New System.Drawing.Size(165, 29)
        '
        'lblInputRel3
        '
        Me.lblInputRel3.AutoSize = True
        Me.lblInputRel3.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputRel3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputRel3.Location = New System.Drawing.Point(656, 92)
        Me.lblInputRel3.Name = "lblInputRel3"
        Me.lblInputRel3.Text = "관련영역3"
        '
        'cboInputRel3
        '
        Me.cboInputRel3.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboInputRel3.FormattingEnabled = True
        Me.cboInputRel3.Location = New System.Drawing.Point(654, 126)
        Me.cboInputRel3.Name = "cboInputRel3"
        Me.cboInputRel3.Size = New System.Drawing.Size(165, 29)
        '
        'lblInputDept
        '
        Me.lblInputDept.AutoSize = True
        Me.lblInputDept.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputDept.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputDept.Location = New System.Drawing.Point(831, 92)
        Me.lblInputDept.Name = "lblInputDept"
        Me.lblInputDept.Text = "부서"
        '
        'cboInputDept
        '
        Me.cboInputDept.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboInputDept.FormattingEnabled = True
        Me.cboInputDept.Location = New System.Drawing.Point(829, 126)
        Me.cboInputDept.Name = "cboInputDept"
        Me.cboInputDept.Size = New System.Drawing.Size(160, 29)
        '
        'lblInputNote
        '
        Me.lblInputNote.AutoSize = True
        Me.lblInputNote.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputNote.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputNote.Location = New System.Drawing.Point(1001, 92)
        Me.lblInputNote.Name = "lblInputNote"
        Me.lblInputNote.Text = "비고"
        '
        'txtInputNote
        '
        Me.txtInputNote.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.txtInputNote.Location = New System.Drawing.Point(999, 126)
        Me.txtInputNote.Name = "txtInputNote"
        Me.txtInputNote.Size = New System.Drawing.Size(260, 31)
        '
        'btnToggleDetail
        '
        Me.btnToggleDetail.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.btnToggleDetail.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnToggleDetail.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.btnToggleDetail.FlatAppearance.BorderSize = 1
        Me.btnToggleDetail.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnToggleDetail.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.btnToggleDetail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.btnToggleDetail.Location = New System.Drawing.Point(1180, 42)
        Me.btnToggleDetail.Name = "btnToggleDetail"
        Me.btnToggleDetail.Size = New System.Drawing.Size(130, 38)
        Me.btnToggleDetail.Text = "▼ 상세 입력"
        Me.btnToggleDetail.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnInputClear
        '
        Me.btnInputClear.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(145, Byte), Integer))
        Me.btnInputClear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnInputClear.FlatAppearance.BorderSize = 0
        Me.btnInputClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInputClear.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnInputClear.ForeColor = System.Drawing.Color.White
        Me.btnInputClear.Location = New System.Drawing.Point(1320, 42)
        Me.btnInputClear.Name = "btnInputClear"
        Me.btnInputClear.Size = New System.Drawing.Size(100, 38)
        Me.btnInputClear.Text = "초기화"
        Me.btnInputClear.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnInputAdd
        '
        Me.btnInputAdd.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnInputAdd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnInputAdd.FlatAppearance.BorderSize = 0
        Me.btnInputAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInputAdd.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnInputAdd.ForeColor = System.Drawing.Color.White
        Me.btnInputAdd.Location = New System.Drawing.Point(1430, 42)
        Me.btnInputAdd.Name = "btnInputAdd"
        Me.btnInputAdd.Size = New System.Drawing.Size(110, 38)
        Me.btnInputAdd.Text = "입력 추가"
        Me.btnInputAdd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridPanel
        '
        Me.gridPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.gridPanel.Controls.Add(Me.Grid)
        Me.gridPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridPanel.Location = New System.Drawing.Point(0, 272)
        Me.gridPanel.Name = "gridPanel"
        Me.gridPanel.Padding = New System.Windows.Forms.Padding(8, 4, 8, 4)
        Me.gridPanel.Size = New System.Drawing.Size(1632, 848)
        Me.gridPanel.TabIndex = 3
        '
        'Grid
        '
        Me.Grid.AccessibleDescription = ""
        Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.Grid.HorizontalScrollBar.Name = ""
        Me.Grid.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.Grid.Location = New System.Drawing.Point(8, 4)
        Me.Grid.MessageBoxCaption = "Spread"
        Me.Grid.Name = "fp1"
        Me.Grid.Size = New System.Drawing.Size(1616, 840)
        Me.Grid.TabIndex = 0
        Me.Grid.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.Grid.VerticalScrollBar.Name = ""
        Me.Grid.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'toolbarPanel
        '
        Me.toolbarPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.toolbarPanel.Controls.Add(Me.btnClose)
        Me.toolbarPanel.Controls.Add(Me.btnSave)
        Me.toolbarPanel.Controls.Add(Me.btnShareLive)
        Me.toolbarPanel.Controls.Add(Me.btnRestore)
        Me.toolbarPanel.Controls.Add(Me.btnRefOther)
        Me.toolbarPanel.Controls.Add(Me.btnRedo)
        Me.toolbarPanel.Controls.Add(Me.lblRestoreCount)
        Me.toolbarPanel.Controls.Add(Me.btnUndo)
        Me.toolbarPanel.Controls.Add(Me.btnDelRow)
        Me.toolbarPanel.Controls.Add(Me.btnAddRow)
        Me.toolbarPanel.Controls.Add(Me.btnSortDate)
        Me.toolbarPanel.Controls.Add(Me.btnRowCopy)
        Me.toolbarPanel.Controls.Add(Me.btnRowPaste)
        Me.toolbarPanel.Controls.Add(Me.btnRowUp)
        Me.toolbarPanel.Controls.Add(Me.btnRowDown)
        Me.headerPanel.Controls.Add(Me.chkSimple)
        Me.headerPanel.Controls.Add(Me.chk달력)
        Me.headerPanel.Controls.Add(Me.chk시수)
        Me.toolbarPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.toolbarPanel.Location = New System.Drawing.Point(0, 1120)
        Me.toolbarPanel.Name = "toolbarPanel"
        Me.toolbarPanel.Size = New System.Drawing.Size(1632, 44)
        Me.toolbarPanel.TabIndex = 4
        '
        'btnAddRow
        '
        Me.btnAddRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnAddRow.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAddRow.FlatAppearance.BorderSize = 0
        Me.btnAddRow.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(30, CType(CType(110, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.btnAddRow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddRow.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnAddRow.ForeColor = System.Drawing.Color.White
        Me.btnAddRow.Location = New System.Drawing.Point(12, 5)
        Me.btnAddRow.Name = "btnAddRow"
        Me.btnAddRow.Size = New System.Drawing.Size(90, 34)
        Me.btnAddRow.TabIndex = 1
        Me.btnAddRow.Text = "+ 행 추가"
        Me.btnAddRow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAddRow.UseVisualStyleBackColor = False
        '
        'btnDelRow
        '
        Me.btnDelRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.btnDelRow.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDelRow.FlatAppearance.BorderSize = 0
        Me.btnDelRow.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(140, Byte), Integer), CType(CType(145, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.btnDelRow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelRow.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnDelRow.ForeColor = System.Drawing.Color.White
        Me.btnDelRow.Location = New System.Drawing.Point(108, 5)
        Me.btnDelRow.Name = "btnDelRow"
        Me.btnDelRow.Size = New System.Drawing.Size(90, 34)
        Me.btnDelRow.TabIndex = 2
        Me.btnDelRow.Text = "- 행 삭제"
        Me.btnDelRow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDelRow.UseVisualStyleBackColor = False
        '
        'btnSortDate
        '
        Me.btnSortDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSortDate.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSortDate.FlatAppearance.BorderSize = 0
        Me.btnSortDate.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(30, CType(CType(110, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.btnSortDate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSortDate.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSortDate.ForeColor = System.Drawing.Color.White
        Me.btnSortDate.Location = New System.Drawing.Point(204, 5)
        Me.btnSortDate.Name = "btnSortDate"
        Me.btnSortDate.Size = New System.Drawing.Size(90, 34)
        Me.btnSortDate.TabIndex = 3
        Me.btnSortDate.Text = "날짜 정렬"
        Me.btnSortDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSortDate.UseVisualStyleBackColor = False
        '
        'btnRowCopy
        '
        Me.btnRowCopy.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnRowCopy.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRowCopy.FlatAppearance.BorderSize = 0
        Me.btnRowCopy.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(30, CType(CType(110, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.btnRowCopy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRowCopy.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnRowCopy.ForeColor = System.Drawing.Color.White
        Me.btnRowCopy.Location = New System.Drawing.Point(300, 5)
        Me.btnRowCopy.Name = "btnRowCopy"
        Me.btnRowCopy.Size = New System.Drawing.Size(82, 34)
        Me.btnRowCopy.TabIndex = 30
        Me.btnRowCopy.Text = "⧉ 행 복사"
        Me.btnRowCopy.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRowCopy.UseVisualStyleBackColor = False
        '
        'btnRowPaste
        '
        Me.btnRowPaste.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnRowPaste.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRowPaste.FlatAppearance.BorderSize = 0
        Me.btnRowPaste.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(30, CType(CType(110, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.btnRowPaste.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRowPaste.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnRowPaste.ForeColor = System.Drawing.Color.White
        Me.btnRowPaste.Location = New System.Drawing.Point(388, 5)
        Me.btnRowPaste.Name = "btnRowPaste"
        Me.btnRowPaste.Size = New System.Drawing.Size(92, 34)
        Me.btnRowPaste.TabIndex = 31
        Me.btnRowPaste.Text = "📋 붙여넣기"
        Me.btnRowPaste.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRowPaste.UseVisualStyleBackColor = False
        '
        'btnRowUp
        '
        Me.btnRowUp.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnRowUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRowUp.FlatAppearance.BorderSize = 0
        Me.btnRowUp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(30, CType(CType(110, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.btnRowUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRowUp.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnRowUp.ForeColor = System.Drawing.Color.White
        Me.btnRowUp.Location = New System.Drawing.Point(486, 5)
        Me.btnRowUp.Name = "btnRowUp"
        Me.btnRowUp.Size = New System.Drawing.Size(44, 34)
        Me.btnRowUp.TabIndex = 32
        Me.btnRowUp.Text = "▲"
        Me.btnRowUp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRowUp.UseVisualStyleBackColor = False
        '
        'btnRowDown
        '
        Me.btnRowDown.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnRowDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRowDown.FlatAppearance.BorderSize = 0
        Me.btnRowDown.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(30, CType(CType(110, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.btnRowDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRowDown.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnRowDown.ForeColor = System.Drawing.Color.White
        Me.btnRowDown.Location = New System.Drawing.Point(536, 5)
        Me.btnRowDown.Name = "btnRowDown"
        Me.btnRowDown.Size = New System.Drawing.Size(44, 34)
        Me.btnRowDown.TabIndex = 33
        Me.btnRowDown.Text = "▼"
        Me.btnRowDown.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRowDown.UseVisualStyleBackColor = False
        '
        'chk달력
        '
        Me.chk달력.AutoSize = True
        Me.chk달력.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chk달력.Checked = True
        Me.chk달력.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk달력.Cursor = System.Windows.Forms.Cursors.Hand
        Me.chk달력.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.chk달력.ForeColor = System.Drawing.Color.White
        Me.chk달력.Location = New System.Drawing.Point(1250, 20)
        Me.chk달력.Name = "chk달력"
        Me.chk달력.Size = New System.Drawing.Size(60, 21)
        Me.chk달력.TabIndex = 5
        Me.chk달력.Text = "달력"
        Me.chk달력.UseVisualStyleBackColor = True
        '
        'chk시수
        '
        Me.chk시수.AutoSize = True
        Me.chk시수.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chk시수.Checked = True
        Me.chk시수.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk시수.Cursor = System.Windows.Forms.Cursors.Hand
        Me.chk시수.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.chk시수.ForeColor = System.Drawing.Color.White
        Me.chk시수.Location = New System.Drawing.Point(1400, 20)
        Me.chk시수.Name = "chk시수"
        Me.chk시수.Size = New System.Drawing.Size(110, 21)
        Me.chk시수.TabIndex = 6
        Me.chk시수.Text = "관련영역 시수"
        Me.chk시수.UseVisualStyleBackColor = True
        '
        'chkSimple
        '
        Me.chkSimple.AutoSize = True
        Me.chkSimple.Cursor = System.Windows.Forms.Cursors.Hand
        Me.chkSimple.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.chkSimple.ForeColor = System.Drawing.Color.White
        Me.chkSimple.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSimple.Location = New System.Drawing.Point(1500, 20)
        Me.chkSimple.Name = "chkSimple"
        Me.chkSimple.Size = New System.Drawing.Size(100, 21)
        Me.chkSimple.TabIndex = 4
        Me.chkSimple.Text = "간단히 보기"
        Me.chkSimple.UseVisualStyleBackColor = True
        '
        'btnUndo
        '
        Me.btnUndo.BackColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(73, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.btnUndo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnUndo.FlatAppearance.BorderSize = 0
        Me.btnUndo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.btnUndo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUndo.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnUndo.ForeColor = System.Drawing.Color.White
        Me.btnUndo.Location = New System.Drawing.Point(220, 5)
        Me.btnUndo.Name = "btnUndo"
        Me.btnUndo.Size = New System.Drawing.Size(42, 34)
        Me.btnUndo.TabIndex = 3
        Me.btnUndo.Text = "◀"
        Me.btnUndo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnUndo.UseVisualStyleBackColor = False
        '
        'lblRestoreCount
        '
        Me.lblRestoreCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.lblRestoreCount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRestoreCount.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblRestoreCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblRestoreCount.Location = New System.Drawing.Point(268, 5)
        Me.lblRestoreCount.Name = "lblRestoreCount"
        Me.lblRestoreCount.Size = New System.Drawing.Size(170, 34)
        Me.lblRestoreCount.TabIndex = 4
        Me.lblRestoreCount.Text = "자료복원0"
        Me.lblRestoreCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnRedo
        '
        Me.btnRedo.BackColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(73, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.btnRedo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRedo.FlatAppearance.BorderSize = 0
        Me.btnRedo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.btnRedo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRedo.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnRedo.ForeColor = System.Drawing.Color.White
        Me.btnRedo.Location = New System.Drawing.Point(444, 5)
        Me.btnRedo.Name = "btnRedo"
        Me.btnRedo.Size = New System.Drawing.Size(42, 34)
        Me.btnRedo.TabIndex = 5
        Me.btnRedo.Text = "▶"
        Me.btnRedo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRedo.UseVisualStyleBackColor = False
        '
        'btnRefOther
        '
        Me.btnRefOther.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(99, Byte), Integer))
        Me.btnRefOther.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRefOther.FlatAppearance.BorderSize = 0
        Me.btnRefOther.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefOther.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnRefOther.ForeColor = System.Drawing.Color.White
        Me.btnRefOther.Location = New System.Drawing.Point(500, 5)
        Me.btnRefOther.Name = "btnRefOther"
        Me.btnRefOther.Size = New System.Drawing.Size(150, 34)
        Me.btnRefOther.TabIndex = 6
        Me.btnRefOther.Text = "다른학교 참고"
        Me.btnRefOther.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRefOther.UseVisualStyleBackColor = False
        '
        'btnRestore
        '
        Me.btnRestore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRestore.BackColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.btnRestore.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRestore.FlatAppearance.BorderSize = 0
        Me.btnRestore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRestore.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.btnRestore.ForeColor = System.Drawing.Color.White
        Me.btnRestore.Location = New System.Drawing.Point(1272, 5)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(90, 34)
        Me.btnRestore.TabIndex = 6
        Me.btnRestore.Text = "백업열기"
        Me.btnRestore.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRestore.UseVisualStyleBackColor = False
        '
        'btnShareLive
        '
        Me.btnShareLive.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShareLive.BackColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.btnShareLive.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnShareLive.FlatAppearance.BorderSize = 0
        Me.btnShareLive.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(36, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.btnShareLive.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShareLive.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnShareLive.ForeColor = System.Drawing.Color.White
        Me.btnShareLive.Location = New System.Drawing.Point(1052, 5)
        Me.btnShareLive.Name = "btnShareLive"
        Me.btnShareLive.Size = New System.Drawing.Size(210, 34)
        Me.btnShareLive.TabIndex = 9
        Me.btnShareLive.Text = "학교 학년 실시간 반영"
        Me.btnShareLive.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnShareLive.UseVisualStyleBackColor = False
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(1372, 5)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(100, 34)
        Me.btnSave.TabIndex = 7
        Me.btnSave.Text = "저장"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(30, CType(CType(150, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(1482, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(138, 34)
        Me.btnClose.TabIndex = 8
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.lblGrip)
        Me.footerPanel.Controls.Add(Me.footerLabel)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 1164)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1632, 30)
        Me.footerPanel.TabIndex = 5
        '
        'lblGrip
        '
        Me.lblGrip.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGrip.BackColor = System.Drawing.Color.Transparent
        Me.lblGrip.Cursor = System.Windows.Forms.Cursors.SizeNWSE
        Me.lblGrip.Font = New System.Drawing.Font("Marlett", 12.0!)
        Me.lblGrip.ForeColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.lblGrip.Location = New System.Drawing.Point(1610, 8)
        Me.lblGrip.Name = "lblGrip"
        Me.lblGrip.Size = New System.Drawing.Size(22, 22)
        Me.lblGrip.TabIndex = 1
        Me.lblGrip.Text = "o"
        Me.lblGrip.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'footerLabel
        '
        Me.footerLabel.BackColor = System.Drawing.Color.Transparent
        Me.footerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.footerLabel.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
        Me.footerLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(175, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.footerLabel.Location = New System.Drawing.Point(0, 0)
        Me.footerLabel.Name = "footerLabel"
        Me.footerLabel.Padding = New System.Windows.Forms.Padding(12, 0, 0, 0)
        Me.footerLabel.Size = New System.Drawing.Size(1632, 30)
        Me.footerLabel.TabIndex = 0
        Me.footerLabel.Text = "  EASYEDU 교육과정 2026  |  학년 행사"
        Me.footerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HangsaGradeForm
        '
        Me.Appearance.Options.UseFont = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1632, 1194)
        Me.Controls.Add(Me.gridPanel)
        Me.Controls.Add(Me.inputFormPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Controls.Add(Me.toolbarPanel)
        Me.Controls.Add(Me.footerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.MinimumSize = New System.Drawing.Size(1000, 600)
        Me.Name = "HangsaGradeForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EASYEDU 교육과정 2026 - 학년 행사"
        Me.headerPanel.ResumeLayout(False)
        Me.filterPanel.ResumeLayout(False)
        Me.inputFormPanel.ResumeLayout(False)
        Me.inputFormPanel.PerformLayout()
        Me.gridPanel.ResumeLayout(False)
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dpInputDate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.toolbarPanel.ResumeLayout(False)
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
