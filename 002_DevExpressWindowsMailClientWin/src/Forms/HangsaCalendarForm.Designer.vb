Namespace Forms
Partial Class HangsaCalendarForm
    Inherits EduStdForm

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents schedulerControl1 As DevExpress.XtraScheduler.SchedulerControl
    Friend WithEvents dateNavigator1 As DevExpress.XtraScheduler.DateNavigator
    Friend WithEvents schedulerStorage1 As DevExpress.XtraScheduler.SchedulerDataStorage
    Friend WithEvents pnlNav As System.Windows.Forms.Panel
    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents lblRange As System.Windows.Forms.Label
    Friend WithEvents pnlOwnerScroll As Panel
    Friend WithEvents picOwner As PictureBox

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        schedulerStorage1 = New DevExpress.XtraScheduler.SchedulerDataStorage(components)
        schedulerControl1 = New DevExpress.XtraScheduler.SchedulerControl()
        dateNavigator1 = New DevExpress.XtraScheduler.DateNavigator()
        pnlNav = New System.Windows.Forms.Panel()
        btnPrev = New System.Windows.Forms.Button()
        btnNext = New System.Windows.Forms.Button()
        lblRange = New System.Windows.Forms.Label()
        pnlOwnerScroll = New Panel()
        picOwner = New PictureBox()
        CType(schedulerStorage1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(schedulerControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(dateNavigator1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(dateNavigator1.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(picOwner, System.ComponentModel.ISupportInitialize).BeginInit()
        pnlNav.SuspendLayout()
        pnlOwnerScroll.SuspendLayout()
        SuspendLayout()
        ' schedulerControl1
        schedulerControl1.DataStorage = schedulerStorage1
        schedulerControl1.Location = New System.Drawing.Point(0, 0)
        schedulerControl1.Name = "schedulerControl1"
        schedulerControl1.Size = New System.Drawing.Size(100, 100)
        schedulerControl1.TabIndex = 0
        schedulerControl1.Views.YearView.UseOptimizedScrolling = False
        schedulerControl1.Visible = False
        ' dateNavigator1
        dateNavigator1.BoldAppointmentDates = False
        dateNavigator1.Dock = System.Windows.Forms.DockStyle.Fill
        dateNavigator1.FirstDayOfWeek = System.DayOfWeek.Sunday
        dateNavigator1.Name = "dateNavigator1"
        dateNavigator1.ShowMonthHeaders = True
        dateNavigator1.Size = New System.Drawing.Size(236, 860)
        dateNavigator1.TabIndex = 1
        ' pnlNav
        pnlNav.BackColor = System.Drawing.Color.White
        pnlNav.Controls.Add(lblRange)
        pnlNav.Controls.Add(btnNext)
        pnlNav.Controls.Add(btnPrev)
        pnlNav.Dock = System.Windows.Forms.DockStyle.Top
        pnlNav.Location = New System.Drawing.Point(0, 0)
        pnlNav.Name = "pnlNav"
        pnlNav.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        pnlNav.Size = New System.Drawing.Size(236, 46)
        pnlNav.TabIndex = 2
        ' btnPrev
        btnPrev.BackColor = System.Drawing.Color.FromArgb(CByte(240), CByte(245), CByte(250))
        btnPrev.Dock = System.Windows.Forms.DockStyle.Left
        btnPrev.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CByte(190), CByte(210), CByte(228))
        btnPrev.FlatAppearance.BorderSize = 1
        btnPrev.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        btnPrev.Font = New System.Drawing.Font("맑은 고딕", 8.25F, System.Drawing.FontStyle.Bold)
        btnPrev.ForeColor = System.Drawing.Color.FromArgb(CByte(47), CByte(111), CByte(180))
        btnPrev.Location = New System.Drawing.Point(4, 5)
        btnPrev.Name = "btnPrev"
        btnPrev.Size = New System.Drawing.Size(110, 36)
        btnPrev.TabIndex = 0
        btnPrev.Text = "◀ 이전"
        btnPrev.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        btnPrev.UseVisualStyleBackColor = False
        ' btnNext
        btnNext.BackColor = System.Drawing.Color.FromArgb(CByte(240), CByte(245), CByte(250))
        btnNext.Dock = System.Windows.Forms.DockStyle.Right
        btnNext.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CByte(190), CByte(210), CByte(228))
        btnNext.FlatAppearance.BorderSize = 1
        btnNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        btnNext.Font = New System.Drawing.Font("맑은 고딕", 8.25F, System.Drawing.FontStyle.Bold)
        btnNext.ForeColor = System.Drawing.Color.FromArgb(CByte(47), CByte(111), CByte(180))
        btnNext.Location = New System.Drawing.Point(122, 5)
        btnNext.Name = "btnNext"
        btnNext.Size = New System.Drawing.Size(110, 36)
        btnNext.TabIndex = 1
        btnNext.Text = "다음 ▶"
        btnNext.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        btnNext.UseVisualStyleBackColor = False
        ' pnlOwnerScroll
        pnlOwnerScroll.AutoScroll = True
        pnlOwnerScroll.BackColor = System.Drawing.Color.White
        pnlOwnerScroll.Controls.Add(picOwner)
        pnlOwnerScroll.Dock = System.Windows.Forms.DockStyle.Fill
        pnlOwnerScroll.Name = "pnlOwnerScroll"
        pnlOwnerScroll.Size = New System.Drawing.Size(236, 854)
        pnlOwnerScroll.TabIndex = 3
        pnlOwnerScroll.Visible = False
        ' picOwner
        picOwner.BackColor = System.Drawing.Color.White
        picOwner.Location = New System.Drawing.Point(0, 0)
        picOwner.Name = "picOwner"
        picOwner.Size = New System.Drawing.Size(236, 100)
        picOwner.TabIndex = 0
        picOwner.TabStop = False
        ' lblRange
        lblRange.Font = New System.Drawing.Font("맑은 고딕", 9F, System.Drawing.FontStyle.Bold)
        lblRange.ForeColor = System.Drawing.Color.FromArgb(CByte(90), CByte(100), CByte(110))
        lblRange.Location = New System.Drawing.Point(78, 4)
        lblRange.Name = "lblRange"
        lblRange.Size = New System.Drawing.Size(80, 30)
        lblRange.TabIndex = 2
        lblRange.Text = "행사 달력"
        lblRange.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        lblRange.Visible = False
        ' HangsaCalendarForm
        AutoScaleDimensions = New System.Drawing.SizeF(10F, 25F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        ClientSize = New System.Drawing.Size(236, 900)
        Controls.Add(dateNavigator1)
        Controls.Add(pnlOwnerScroll)
        Controls.Add(schedulerControl1)
        Controls.Add(pnlNav)
        Controls.SetChildIndex(dateNavigator1, 0)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Name = "HangsaCalendarForm"
        Text = "행사 달력"
        CType(schedulerStorage1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(schedulerControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(dateNavigator1.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(dateNavigator1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(picOwner, System.ComponentModel.ISupportInitialize).EndInit()
        pnlNav.ResumeLayout(False)
        pnlOwnerScroll.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

End Class
End Namespace
