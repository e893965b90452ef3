Imports DevExpress.XtraEditors
Imports DevExpress.XtraScheduler

Namespace Forms
    Partial Class SchedulerCalendarForm
        Inherits EduXtraForm

        Private components As System.ComponentModel.IContainer = Nothing
        Friend WithEvents schedulerControl1 As DevExpress.XtraScheduler.SchedulerControl
        Friend WithEvents dateNavigator1 As DevExpress.XtraScheduler.DateNavigator
        Friend WithEvents schedulerStorage1 As DevExpress.XtraScheduler.SchedulerDataStorage
        Friend WithEvents headerPanel As System.Windows.Forms.Panel
        Friend WithEvents lblTitle As System.Windows.Forms.Label
        Friend WithEvents cboEventSource As DevExpress.XtraEditors.ComboBoxEdit
        Friend WithEvents btnClose As System.Windows.Forms.Button
        Friend WithEvents btnViewDay As System.Windows.Forms.Button
        Friend WithEvents btnViewWeek As System.Windows.Forms.Button
        Friend WithEvents btnViewMonth As System.Windows.Forms.Button

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.schedulerStorage1 = New DevExpress.XtraScheduler.SchedulerDataStorage(Me.components)
            Me.schedulerControl1 = New DevExpress.XtraScheduler.SchedulerControl()
            Me.dateNavigator1 = New DevExpress.XtraScheduler.DateNavigator()
            Me.headerPanel = New System.Windows.Forms.Panel()
            Me.cboEventSource = New DevExpress.XtraEditors.ComboBoxEdit()
            Me.btnClose = New System.Windows.Forms.Button()
            Me.lblTitle = New System.Windows.Forms.Label()
            Me.btnViewDay = New System.Windows.Forms.Button()
            Me.btnViewWeek = New System.Windows.Forms.Button()
            Me.btnViewMonth = New System.Windows.Forms.Button()
            CType(Me.schedulerStorage1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.schedulerControl1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dateNavigator1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dateNavigator1.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.headerPanel.SuspendLayout()
            CType(Me.cboEventSource.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'schedulerStorage1
            '
            Me.schedulerStorage1.Appointments.Labels.CreateNewLabel(CType(0, Object), "None", "&None", System.Drawing.SystemColors.Window)
            Me.schedulerStorage1.Appointments.Labels.CreateNewLabel(CType(1, Object), "Important", "&Important", System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(194, Byte), Integer), CType(CType(190, Byte), Integer)))
            Me.schedulerStorage1.Appointments.Labels.CreateNewLabel(CType(2, Object), "Business", "&Business", System.Drawing.Color.FromArgb(CType(CType(168, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(255, Byte), Integer)))
            Me.schedulerStorage1.Appointments.Labels.CreateNewLabel(CType(3, Object), "Personal", "&Personal", System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(156, Byte), Integer)))
            Me.schedulerStorage1.Appointments.Labels.CreateNewLabel(CType(4, Object), "Vacation", "&Vacation", System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(199, Byte), Integer)))
            Me.schedulerStorage1.Appointments.Labels.CreateNewLabel(CType(5, Object), "Must Attend", "Must &Attend", System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(147, Byte), Integer)))
            Me.schedulerStorage1.Appointments.Labels.CreateNewLabel(CType(6, Object), "Travel Required", "&Travel Required", System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(255, Byte), Integer)))
            Me.schedulerStorage1.Appointments.Labels.CreateNewLabel(CType(7, Object), "Needs Preparation", "&Needs Preparation", System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(152, Byte), Integer)))
            Me.schedulerStorage1.Appointments.Labels.CreateNewLabel(CType(8, Object), "Birthday", "&Birthday", System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(233, Byte), Integer)))
            Me.schedulerStorage1.Appointments.Labels.CreateNewLabel(CType(9, Object), "Anniversary", "&Anniversary", System.Drawing.Color.FromArgb(CType(CType(141, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(223, Byte), Integer)))
            Me.schedulerStorage1.Appointments.Labels.CreateNewLabel(CType(10, Object), "Phone Call", "Phone &Call", System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(165, Byte), Integer)))
            '
            'schedulerControl1
            '
            Me.schedulerControl1.ActiveViewType = DevExpress.XtraScheduler.SchedulerViewType.Month
            Me.schedulerControl1.DataStorage = Me.schedulerStorage1
            Me.schedulerControl1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.schedulerControl1.Location = New System.Drawing.Point(314, 75)
            Me.schedulerControl1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
            Me.schedulerControl1.Name = "schedulerControl1"
            Me.schedulerControl1.OptionsView.FirstDayOfWeek = DevExpress.XtraScheduler.FirstDayOfWeek.Sunday
            Me.schedulerControl1.Size = New System.Drawing.Size(1068, 1060)
            Me.schedulerControl1.Start = New Date(2026, 4, 5, 0, 0, 0, 0)
            Me.schedulerControl1.TabIndex = 0
            Me.schedulerControl1.Views.YearView.UseOptimizedScrolling = False
            '
            'dateNavigator1
            '
            Me.dateNavigator1.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
            Me.dateNavigator1.DateTime = New Date(2026, 4, 5, 0, 0, 0, 0)
            Me.dateNavigator1.Dock = System.Windows.Forms.DockStyle.Left
            Me.dateNavigator1.EditValue = New Date(2026, 4, 5, 0, 0, 0, 0)
            Me.dateNavigator1.FirstDayOfWeek = System.DayOfWeek.Sunday
            Me.dateNavigator1.Location = New System.Drawing.Point(0, 75)
            Me.dateNavigator1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
            Me.dateNavigator1.Name = "dateNavigator1"
            Me.dateNavigator1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 0)
            Me.dateNavigator1.SchedulerControl = Me.schedulerControl1
            Me.dateNavigator1.Size = New System.Drawing.Size(314, 1060)
            Me.dateNavigator1.TabIndex = 1
            '
            'headerPanel
            '
            Me.headerPanel.BackColor = EasyEduColors.HeaderBg
            Me.headerPanel.Controls.Add(Me.cboEventSource)
            Me.headerPanel.Controls.Add(Me.btnClose)
            Me.headerPanel.Controls.Add(Me.lblTitle)
            Me.headerPanel.Controls.Add(Me.btnViewDay)
            Me.headerPanel.Controls.Add(Me.btnViewWeek)
            Me.headerPanel.Controls.Add(Me.btnViewMonth)
            Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.headerPanel.Location = New System.Drawing.Point(0, 0)
            Me.headerPanel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
            Me.headerPanel.Name = "headerPanel"
            Me.headerPanel.Size = New System.Drawing.Size(1382, 62)
            Me.headerPanel.TabIndex = 2
            '
            'cboEventSource
            '
            Me.cboEventSource.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cboEventSource.EditValue = "학교행사"
            Me.cboEventSource.Location = New System.Drawing.Point(1062, 15)
            Me.cboEventSource.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
            Me.cboEventSource.Name = "cboEventSource"
            Me.cboEventSource.Properties.Items.AddRange(New Object() {"학교행사", "1학년행사", "2학년행사", "3학년행사", "4학년행사", "5학년행사", "6학년행사"})
            Me.cboEventSource.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
            Me.cboEventSource.Size = New System.Drawing.Size(186, 32)
            Me.cboEventSource.TabIndex = 0
            '
            'btnClose
            '
            Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(210, Byte), Integer))
            Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnClose.ForeColor = System.Drawing.Color.White
            Me.btnClose.Location = New System.Drawing.Point(1270, 7)
            Me.btnClose.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
            Me.btnClose.Name = "btnClose"
            Me.btnClose.Size = New System.Drawing.Size(100, 47)
            Me.btnClose.TabIndex = 1
            Me.btnClose.Text = "닫기"
            Me.btnClose.UseVisualStyleBackColor = False
            '
            'lblTitle
            '
            Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
            Me.lblTitle.ForeColor = System.Drawing.Color.White
            Me.lblTitle.Location = New System.Drawing.Point(23, 0)
            Me.lblTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
            Me.lblTitle.Name = "lblTitle"
            Me.lblTitle.Size = New System.Drawing.Size(286, 62)
            Me.lblTitle.TabIndex = 2
            Me.lblTitle.Text = "학사일정 달력"
            Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'btnViewDay
            '
            Me.btnViewDay.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(210, Byte), Integer))
            Me.btnViewDay.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnViewDay.FlatAppearance.BorderSize = 0
            Me.btnViewDay.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnViewDay.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnViewDay.ForeColor = System.Drawing.Color.White
            Me.btnViewDay.Location = New System.Drawing.Point(314, 7)
            Me.btnViewDay.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
            Me.btnViewDay.Name = "btnViewDay"
            Me.btnViewDay.Size = New System.Drawing.Size(114, 47)
            Me.btnViewDay.TabIndex = 3
            Me.btnViewDay.Text = "일보기"
            Me.btnViewDay.UseVisualStyleBackColor = False
            '
            'btnViewWeek
            '
            Me.btnViewWeek.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(210, Byte), Integer))
            Me.btnViewWeek.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnViewWeek.FlatAppearance.BorderSize = 0
            Me.btnViewWeek.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnViewWeek.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnViewWeek.ForeColor = System.Drawing.Color.White
            Me.btnViewWeek.Location = New System.Drawing.Point(436, 7)
            Me.btnViewWeek.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
            Me.btnViewWeek.Name = "btnViewWeek"
            Me.btnViewWeek.Size = New System.Drawing.Size(114, 47)
            Me.btnViewWeek.TabIndex = 4
            Me.btnViewWeek.Text = "주보기"
            Me.btnViewWeek.UseVisualStyleBackColor = False
            '
            'btnViewMonth
            '
            Me.btnViewMonth.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(210, Byte), Integer))
            Me.btnViewMonth.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnViewMonth.FlatAppearance.BorderSize = 0
            Me.btnViewMonth.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnViewMonth.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnViewMonth.ForeColor = System.Drawing.Color.White
            Me.btnViewMonth.Location = New System.Drawing.Point(557, 7)
            Me.btnViewMonth.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
            Me.btnViewMonth.Name = "btnViewMonth"
            Me.btnViewMonth.Size = New System.Drawing.Size(114, 47)
            Me.btnViewMonth.TabIndex = 5
            Me.btnViewMonth.Text = "월보기"
            Me.btnViewMonth.UseVisualStyleBackColor = False
            '
            'SchedulerCalendarForm
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 25.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
            Me.ClientSize = New System.Drawing.Size(1382, 1135)
            Me.Controls.Add(Me.schedulerControl1)
            Me.Controls.Add(Me.dateNavigator1)
            Me.Controls.Add(Me.headerPanel)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.MinimumSize = New System.Drawing.Size(1286, 1000)
            Me.Name = "SchedulerCalendarForm"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "학사일정 달력"
            CType(Me.schedulerStorage1, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.schedulerControl1, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dateNavigator1.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dateNavigator1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.headerPanel.ResumeLayout(False)
            CType(Me.cboEventSource.Properties, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub
    End Class
End Namespace
