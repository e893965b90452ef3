Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread

Namespace Forms
    Partial Public Class JeondamCurriculumForm
        Inherits EduXtraForm


        ''' <summary>
        ''' Required method for Designer support - do not modify
        ''' the contents of this method with the code editor.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            headerPanel = New Panel()
            headerLabel = New Label()
            toolPanel = New Panel()
            lblSubject = New Label()
            cboSubject = New ComboBoxEdit()
            btn1학기 = New SimpleButton()
            btn2학기 = New SimpleButton()
            chk간단히 = New CheckBox()
            btn다른학교 = New SimpleButton()
            btn과목공유 = New SimpleButton()
            publisherPanel = New FlowLayoutPanel()
            lblPublisherLabel = New Label()
            lblPubNotice = New Label()
            infoPanel = New Panel()
            lblInfo = New Label()
            flowUnits = New FlowLayoutPanel()
            btnU기본 = New SimpleButton()
            UnitButton1 = New SimpleButton()
            UnitButton2 = New SimpleButton()
            UnitButton3 = New SimpleButton()
            UnitButton4 = New SimpleButton()
            UnitButton5 = New SimpleButton()
            UnitButton6 = New SimpleButton()
            UnitButton7 = New SimpleButton()
            UnitButton8 = New SimpleButton()
            UnitButton9 = New SimpleButton()
            UnitButton10 = New SimpleButton()
            UnitButton11 = New SimpleButton()
            UnitButton12 = New SimpleButton()
            UnitButton13 = New SimpleButton()
            UnitButton14 = New SimpleButton()
            UnitButton15 = New SimpleButton()
            fpSpread = New FpSpread()
            fpHelper = New FpSpread()
            buttonPanel = New Panel()
            btn입력 = New SimpleButton()
            btn삭제 = New SimpleButton()
            btn저장적용 = New SimpleButton()
            btn증배 = New SimpleButton()
            btn감축 = New SimpleButton()
            btn되살리기 = New SimpleButton()
            btn되살리기우 = New SimpleButton()
            lbl자료복원 = New Label()
            btn검인정설정 = New SimpleButton()
            btn12학기 = New SimpleButton()
            btn출력 = New SimpleButton()
            btn차시정렬 = New SimpleButton()
            btnFontDown = New SimpleButton()
            btnFontUp = New SimpleButton()
            footerPanel = New Panel()
            footerLabel = New Label()
            headerPanel.SuspendLayout()
            toolPanel.SuspendLayout()
            publisherPanel.SuspendLayout()
            infoPanel.SuspendLayout()
            flowUnits.SuspendLayout()
            buttonPanel.SuspendLayout()
            footerPanel.SuspendLayout()
            CType(cboSubject.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(fpSpread, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(fpHelper, System.ComponentModel.ISupportInitialize).BeginInit()
            SuspendLayout()
            ' 
            ' headerPanel
            ' 
            headerPanel.BackColor = EasyEduColors.HeaderBg
            headerPanel.Controls.Add(headerLabel)
            headerPanel.Dock = DockStyle.Top
            headerPanel.Name = "headerPanel"
            headerPanel.Size = New Size(1500, 62)
            ' 
            ' headerLabel
            ' 
            headerLabel.BackColor = Color.Transparent
            headerLabel.Font = New Font("맑은 고딕", 16F, FontStyle.Bold)
            headerLabel.ForeColor = Color.White
            headerLabel.Location = New Point(20, 0)
            headerLabel.Name = "headerLabel"
            headerLabel.Size = New Size(800, 62)
            headerLabel.Text = "전담 교육과정 편집"
            headerLabel.TextAlign = ContentAlignment.MiddleLeft
            ' 
            ' toolPanel
            ' 
            toolPanel.BackColor = Color.FromArgb(CByte(244), CByte(247), CByte(250))
            toolPanel.Controls.Add(lblSubject)
            toolPanel.Controls.Add(cboSubject)
            toolPanel.Controls.Add(btn1학기)
            toolPanel.Controls.Add(btn2학기)
            toolPanel.Controls.Add(chk간단히)
            toolPanel.Controls.Add(btn다른학교)
            toolPanel.Controls.Add(btn과목공유)
            toolPanel.Controls.Add(flowUnits)
            toolPanel.Dock = DockStyle.Top
            toolPanel.Name = "toolPanel"
            toolPanel.Padding = New Padding(15, 5, 15, 5)
            toolPanel.Size = New Size(1500, 50)
            ' 
            ' lblSubject
            ' 
            lblSubject.AutoSize = True
            lblSubject.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            lblSubject.ForeColor = Color.FromArgb(CByte(80), CByte(80), CByte(80))
            lblSubject.Location = New Point(15, 13)
            lblSubject.Name = "lblSubject"
            lblSubject.Text = "전담 과목:"
            ' 
            ' cboSubject
            ' 
            cboSubject.Location = New Point(100, 9)
            cboSubject.Name = "cboSubject"
            cboSubject.Properties.Appearance.Font = New Font("맑은 고딕", 11F, FontStyle.Bold)
            cboSubject.Properties.Appearance.Options.UseFont = True
            cboSubject.Properties.TextEditStyle = XtraEditors.Controls.TextEditStyles.HideTextEditor
            cboSubject.Size = New Size(160, 32)
            ' 
            ' btn1학기
            ' 
            btn1학기.Appearance.BackColor = Color.White
            btn1학기.Appearance.Font = New Font("맑은 고딕", 9F, FontStyle.Bold)
            btn1학기.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            btn1학기.Appearance.Options.UseBackColor = True
            btn1학기.Appearance.Options.UseFont = True
            btn1학기.Appearance.Options.UseForeColor = True
            btn1학기.Appearance.Options.UseTextOptions = True
            btn1학기.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btn1학기.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            btn1학기.Cursor = Cursors.Hand
            btn1학기.Location = New Point(266, 9)
            btn1학기.Name = "btn1학기"
            btn1학기.Size = New Size(62, 28)
            btn1학기.Text = "1학기"
            ' 
            ' btn2학기
            ' 
            btn2학기.Appearance.BackColor = Color.White
            btn2학기.Appearance.Font = New Font("맑은 고딕", 9F, FontStyle.Bold)
            btn2학기.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            btn2학기.Appearance.Options.UseBackColor = True
            btn2학기.Appearance.Options.UseFont = True
            btn2학기.Appearance.Options.UseForeColor = True
            btn2학기.Appearance.Options.UseTextOptions = True
            btn2학기.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btn2학기.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            btn2학기.Cursor = Cursors.Hand
            btn2학기.Location = New Point(332, 9)
            btn2학기.Name = "btn2학기"
            btn2학기.Size = New Size(62, 28)
            btn2학기.Text = "2학기"
            ' 
            ' btn다른학교
            ' 
            btn다른학교.Appearance.BackColor = Color.White
            btn다른학교.Appearance.Font = New Font("맑은 고딕", 9F, FontStyle.Bold)
            btn다른학교.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            btn다른학교.Appearance.Options.UseBackColor = True
            btn다른학교.Appearance.Options.UseFont = True
            btn다른학교.Appearance.Options.UseForeColor = True
            btn다른학교.Appearance.Options.UseTextOptions = True
            btn다른학교.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btn다른학교.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            btn다른학교.Cursor = Cursors.Hand
            btn다른학교.Location = New Point(406, 9)
            btn다른학교.Name = "btn다른학교"
            btn다른학교.Size = New Size(130, 28)
            btn다른학교.Text = "다른학교 자료"
            ' 
            ' btn과목공유
            ' 
            btn과목공유.Appearance.BackColor = Color.White
            btn과목공유.Appearance.Font = New Font("맑은 고딕", 9F, FontStyle.Bold)
            btn과목공유.Appearance.ForeColor = Color.FromArgb(CByte(19), CByte(141), CByte(117))
            btn과목공유.Appearance.Options.UseBackColor = True
            btn과목공유.Appearance.Options.UseFont = True
            btn과목공유.Appearance.Options.UseForeColor = True
            btn과목공유.Appearance.Options.UseTextOptions = True
            btn과목공유.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btn과목공유.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            btn과목공유.Cursor = Cursors.Hand
            btn과목공유.Location = New Point(546, 9)
            btn과목공유.Name = "btn과목공유"
            btn과목공유.Size = New Size(130, 28)
            btn과목공유.Text = "과목 공유"
            ' 
            ' publisherPanel
            ' 
            publisherPanel.BackColor = Color.FromArgb(CByte(252), CByte(250), CByte(240))
            publisherPanel.Controls.Add(lblPublisherLabel)
            publisherPanel.Controls.Add(lblPubNotice)
            publisherPanel.Dock = DockStyle.Top
            publisherPanel.Name = "publisherPanel"
            publisherPanel.Padding = New Padding(15, 4, 15, 4)
            publisherPanel.Size = New Size(1500, 38)
            publisherPanel.WrapContents = False
            ' 
            ' lblPublisherLabel
            ' 
            lblPublisherLabel.AutoSize = True
            lblPublisherLabel.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            lblPublisherLabel.ForeColor = Color.FromArgb(CByte(150), CByte(100), CByte(30))
            lblPublisherLabel.Margin = New Padding(2, 7, 8, 0)
            lblPublisherLabel.Name = "lblPublisherLabel"
            lblPublisherLabel.Text = "출판사 자료:"
            ' 
            ' lblPubNotice
            ' 
            lblPubNotice.AutoSize = True
            lblPubNotice.Font = New Font("맑은 고딕", 9F)
            lblPubNotice.ForeColor = Color.FromArgb(CByte(192), CByte(57), CByte(43))
            lblPubNotice.Margin = New Padding(10, 7, 0, 0)
            lblPubNotice.Name = "lblPubNotice"
            lblPubNotice.Text = "※ 출판사를 오른쪽 단추로 눌러 우리 학교 교과서로 등록하십시오."
            lblPubNotice.Visible = False
            ' 
            ' infoPanel
            ' 
            infoPanel.BackColor = Color.FromArgb(CByte(240), CByte(245), CByte(252))
            infoPanel.Controls.Add(lblInfo)
            infoPanel.Dock = DockStyle.Top
            infoPanel.Name = "infoPanel"
            infoPanel.Size = New Size(1500, 28)
            ' 
            ' lblInfo
            ' 
            lblInfo.Dock = DockStyle.Fill
            lblInfo.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            lblInfo.ForeColor = Color.FromArgb(CByte(41), CByte(80), CByte(140))
            lblInfo.Name = "lblInfo"
            lblInfo.Padding = New Padding(15, 0, 0, 0)
            lblInfo.Text = "기준시수: -    편성시수: -    입력차시: -"
            lblInfo.TextAlign = ContentAlignment.MiddleLeft
            ' 
            ' chk간단히
            ' 
            chk간단히.AutoSize = True
            chk간단히.Font = New Font("맑은 고딕", 9.5F)
            chk간단히.ForeColor = Color.FromArgb(CByte(80), CByte(80), CByte(80))
            chk간단히.Location = New Point(1370, 14)
            chk간단히.Name = "chk간단히"
            chk간단히.Text = "간단히 보기"
            chk간단히.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            ' 
            ' flowUnits
            ' 
            flowUnits.BackColor = Color.Transparent
            flowUnits.Controls.Add(btnU기본)
            flowUnits.Controls.Add(UnitButton1)
            flowUnits.Controls.Add(UnitButton2)
            flowUnits.Controls.Add(UnitButton3)
            flowUnits.Controls.Add(UnitButton4)
            flowUnits.Controls.Add(UnitButton5)
            flowUnits.Controls.Add(UnitButton6)
            flowUnits.Controls.Add(UnitButton7)
            flowUnits.Controls.Add(UnitButton8)
            flowUnits.Controls.Add(UnitButton9)
            flowUnits.Controls.Add(UnitButton10)
            flowUnits.Controls.Add(UnitButton11)
            flowUnits.Controls.Add(UnitButton12)
            flowUnits.Controls.Add(UnitButton13)
            flowUnits.Controls.Add(UnitButton14)
            flowUnits.Controls.Add(UnitButton15)
            flowUnits.Location = New Point(686, 10)
            flowUnits.Name = "flowUnits"
            flowUnits.Size = New Size(680, 32)
            flowUnits.WrapContents = False
            ' 
            ' btnU기본
            ' 
            btnU기본.Appearance.BackColor = Color.White
            btnU기본.Appearance.Font = New Font("맑은 고딕", 9F)
            btnU기본.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            btnU기본.Appearance.Options.UseBackColor = True
            btnU기본.Appearance.Options.UseFont = True
            btnU기본.Appearance.Options.UseForeColor = True
            btnU기본.Appearance.Options.UseTextOptions = True
            btnU기본.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btnU기본.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            btnU기본.Cursor = Cursors.Hand
            btnU기본.Margin = New Padding(2, 0, 2, 0)
            btnU기본.Name = "btnU기본"
            btnU기본.Size = New Size(48, 28)
            btnU기본.Tag = "기본"
            btnU기본.Text = "기본"
            ' 
            ' UnitButton1
            ' 
            UnitButton1.Appearance.BackColor = Color.White
            UnitButton1.Appearance.Font = New Font("맑은 고딕", 9F)
            UnitButton1.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            UnitButton1.Appearance.Options.UseBackColor = True
            UnitButton1.Appearance.Options.UseFont = True
            UnitButton1.Appearance.Options.UseForeColor = True
            UnitButton1.Appearance.Options.UseTextOptions = True
            UnitButton1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            UnitButton1.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            UnitButton1.Cursor = Cursors.Hand
            UnitButton1.Margin = New Padding(2, 0, 2, 0)
            UnitButton1.Name = "btnU1"
            UnitButton1.Size = New Size(34, 28)
            UnitButton1.Tag = "1"
            UnitButton1.Text = "1"
            ' 
            ' UnitButton2
            ' 
            UnitButton2.Appearance.BackColor = Color.White
            UnitButton2.Appearance.Font = New Font("맑은 고딕", 9F)
            UnitButton2.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            UnitButton2.Appearance.Options.UseBackColor = True
            UnitButton2.Appearance.Options.UseFont = True
            UnitButton2.Appearance.Options.UseForeColor = True
            UnitButton2.Appearance.Options.UseTextOptions = True
            UnitButton2.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            UnitButton2.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            UnitButton2.Cursor = Cursors.Hand
            UnitButton2.Margin = New Padding(2, 0, 2, 0)
            UnitButton2.Name = "btnU2"
            UnitButton2.Size = New Size(34, 28)
            UnitButton2.Tag = "2"
            UnitButton2.Text = "2"
            ' 
            ' UnitButton3
            ' 
            UnitButton3.Appearance.BackColor = Color.White
            UnitButton3.Appearance.Font = New Font("맑은 고딕", 9F)
            UnitButton3.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            UnitButton3.Appearance.Options.UseBackColor = True
            UnitButton3.Appearance.Options.UseFont = True
            UnitButton3.Appearance.Options.UseForeColor = True
            UnitButton3.Appearance.Options.UseTextOptions = True
            UnitButton3.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            UnitButton3.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            UnitButton3.Cursor = Cursors.Hand
            UnitButton3.Margin = New Padding(2, 0, 2, 0)
            UnitButton3.Name = "btnU3"
            UnitButton3.Size = New Size(34, 28)
            UnitButton3.Tag = "3"
            UnitButton3.Text = "3"
            ' 
            ' UnitButton4
            ' 
            UnitButton4.Appearance.BackColor = Color.White
            UnitButton4.Appearance.Font = New Font("맑은 고딕", 9F)
            UnitButton4.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            UnitButton4.Appearance.Options.UseBackColor = True
            UnitButton4.Appearance.Options.UseFont = True
            UnitButton4.Appearance.Options.UseForeColor = True
            UnitButton4.Appearance.Options.UseTextOptions = True
            UnitButton4.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            UnitButton4.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            UnitButton4.Cursor = Cursors.Hand
            UnitButton4.Margin = New Padding(2, 0, 2, 0)
            UnitButton4.Name = "btnU4"
            UnitButton4.Size = New Size(34, 28)
            UnitButton4.Tag = "4"
            UnitButton4.Text = "4"
            ' 
            ' UnitButton5
            ' 
            UnitButton5.Appearance.BackColor = Color.White
            UnitButton5.Appearance.Font = New Font("맑은 고딕", 9F)
            UnitButton5.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            UnitButton5.Appearance.Options.UseBackColor = True
            UnitButton5.Appearance.Options.UseFont = True
            UnitButton5.Appearance.Options.UseForeColor = True
            UnitButton5.Appearance.Options.UseTextOptions = True
            UnitButton5.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            UnitButton5.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            UnitButton5.Cursor = Cursors.Hand
            UnitButton5.Margin = New Padding(2, 0, 2, 0)
            UnitButton5.Name = "btnU5"
            UnitButton5.Size = New Size(34, 28)
            UnitButton5.Tag = "5"
            UnitButton5.Text = "5"
            ' 
            ' UnitButton6
            ' 
            UnitButton6.Appearance.BackColor = Color.White
            UnitButton6.Appearance.Font = New Font("맑은 고딕", 9F)
            UnitButton6.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            UnitButton6.Appearance.Options.UseBackColor = True
            UnitButton6.Appearance.Options.UseFont = True
            UnitButton6.Appearance.Options.UseForeColor = True
            UnitButton6.Appearance.Options.UseTextOptions = True
            UnitButton6.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            UnitButton6.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            UnitButton6.Cursor = Cursors.Hand
            UnitButton6.Margin = New Padding(2, 0, 2, 0)
            UnitButton6.Name = "btnU6"
            UnitButton6.Size = New Size(34, 28)
            UnitButton6.Tag = "6"
            UnitButton6.Text = "6"
            ' 
            ' UnitButton7
            ' 
            UnitButton7.Appearance.BackColor = Color.White
            UnitButton7.Appearance.Font = New Font("맑은 고딕", 9F)
            UnitButton7.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            UnitButton7.Appearance.Options.UseBackColor = True
            UnitButton7.Appearance.Options.UseFont = True
            UnitButton7.Appearance.Options.UseForeColor = True
            UnitButton7.Appearance.Options.UseTextOptions = True
            UnitButton7.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            UnitButton7.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            UnitButton7.Cursor = Cursors.Hand
            UnitButton7.Margin = New Padding(2, 0, 2, 0)
            UnitButton7.Name = "btnU7"
            UnitButton7.Size = New Size(34, 28)
            UnitButton7.Tag = "7"
            UnitButton7.Text = "7"
            ' 
            ' UnitButton8
            ' 
            UnitButton8.Appearance.BackColor = Color.White
            UnitButton8.Appearance.Font = New Font("맑은 고딕", 9F)
            UnitButton8.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            UnitButton8.Appearance.Options.UseBackColor = True
            UnitButton8.Appearance.Options.UseFont = True
            UnitButton8.Appearance.Options.UseForeColor = True
            UnitButton8.Appearance.Options.UseTextOptions = True
            UnitButton8.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            UnitButton8.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            UnitButton8.Cursor = Cursors.Hand
            UnitButton8.Margin = New Padding(2, 0, 2, 0)
            UnitButton8.Name = "btnU8"
            UnitButton8.Size = New Size(34, 28)
            UnitButton8.Tag = "8"
            UnitButton8.Text = "8"
            ' 
            ' UnitButton9
            ' 
            UnitButton9.Appearance.BackColor = Color.White
            UnitButton9.Appearance.Font = New Font("맑은 고딕", 9F)
            UnitButton9.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            UnitButton9.Appearance.Options.UseBackColor = True
            UnitButton9.Appearance.Options.UseFont = True
            UnitButton9.Appearance.Options.UseForeColor = True
            UnitButton9.Appearance.Options.UseTextOptions = True
            UnitButton9.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            UnitButton9.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            UnitButton9.Cursor = Cursors.Hand
            UnitButton9.Margin = New Padding(2, 0, 2, 0)
            UnitButton9.Name = "btnU9"
            UnitButton9.Size = New Size(34, 28)
            UnitButton9.Tag = "9"
            UnitButton9.Text = "9"
            ' 
            ' UnitButton10
            ' 
            UnitButton10.Appearance.BackColor = Color.White
            UnitButton10.Appearance.Font = New Font("맑은 고딕", 9F)
            UnitButton10.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            UnitButton10.Appearance.Options.UseBackColor = True
            UnitButton10.Appearance.Options.UseFont = True
            UnitButton10.Appearance.Options.UseForeColor = True
            UnitButton10.Appearance.Options.UseTextOptions = True
            UnitButton10.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            UnitButton10.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            UnitButton10.Cursor = Cursors.Hand
            UnitButton10.Margin = New Padding(2, 0, 2, 0)
            UnitButton10.Name = "btnU10"
            UnitButton10.Size = New Size(34, 28)
            UnitButton10.Tag = "10"
            UnitButton10.Text = "10"
            ' 
            ' UnitButton11
            ' 
            UnitButton11.Appearance.BackColor = Color.White
            UnitButton11.Appearance.Font = New Font("맑은 고딕", 9F)
            UnitButton11.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            UnitButton11.Appearance.Options.UseBackColor = True
            UnitButton11.Appearance.Options.UseFont = True
            UnitButton11.Appearance.Options.UseForeColor = True
            UnitButton11.Appearance.Options.UseTextOptions = True
            UnitButton11.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            UnitButton11.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            UnitButton11.Cursor = Cursors.Hand
            UnitButton11.Margin = New Padding(2, 0, 2, 0)
            UnitButton11.Name = "btnU11"
            UnitButton11.Size = New Size(34, 28)
            UnitButton11.Tag = "11"
            UnitButton11.Text = "11"
            ' 
            ' UnitButton12
            ' 
            UnitButton12.Appearance.BackColor = Color.White
            UnitButton12.Appearance.Font = New Font("맑은 고딕", 9F)
            UnitButton12.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            UnitButton12.Appearance.Options.UseBackColor = True
            UnitButton12.Appearance.Options.UseFont = True
            UnitButton12.Appearance.Options.UseForeColor = True
            UnitButton12.Appearance.Options.UseTextOptions = True
            UnitButton12.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            UnitButton12.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            UnitButton12.Cursor = Cursors.Hand
            UnitButton12.Margin = New Padding(2, 0, 2, 0)
            UnitButton12.Name = "btnU12"
            UnitButton12.Size = New Size(34, 28)
            UnitButton12.Tag = "12"
            UnitButton12.Text = "12"
            ' 
            ' UnitButton13
            ' 
            UnitButton13.Appearance.BackColor = Color.White
            UnitButton13.Appearance.Font = New Font("맑은 고딕", 9F)
            UnitButton13.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            UnitButton13.Appearance.Options.UseBackColor = True
            UnitButton13.Appearance.Options.UseFont = True
            UnitButton13.Appearance.Options.UseForeColor = True
            UnitButton13.Appearance.Options.UseTextOptions = True
            UnitButton13.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            UnitButton13.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            UnitButton13.Cursor = Cursors.Hand
            UnitButton13.Margin = New Padding(2, 0, 2, 0)
            UnitButton13.Name = "btnU13"
            UnitButton13.Size = New Size(34, 28)
            UnitButton13.Tag = "13"
            UnitButton13.Text = "13"
            ' 
            ' UnitButton14
            ' 
            UnitButton14.Appearance.BackColor = Color.White
            UnitButton14.Appearance.Font = New Font("맑은 고딕", 9F)
            UnitButton14.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            UnitButton14.Appearance.Options.UseBackColor = True
            UnitButton14.Appearance.Options.UseFont = True
            UnitButton14.Appearance.Options.UseForeColor = True
            UnitButton14.Appearance.Options.UseTextOptions = True
            UnitButton14.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            UnitButton14.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            UnitButton14.Cursor = Cursors.Hand
            UnitButton14.Margin = New Padding(2, 0, 2, 0)
            UnitButton14.Name = "btnU14"
            UnitButton14.Size = New Size(34, 28)
            UnitButton14.Tag = "14"
            UnitButton14.Text = "14"
            ' 
            ' UnitButton15
            ' 
            UnitButton15.Appearance.BackColor = Color.White
            UnitButton15.Appearance.Font = New Font("맑은 고딕", 9F)
            UnitButton15.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            UnitButton15.Appearance.Options.UseBackColor = True
            UnitButton15.Appearance.Options.UseFont = True
            UnitButton15.Appearance.Options.UseForeColor = True
            UnitButton15.Appearance.Options.UseTextOptions = True
            UnitButton15.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            UnitButton15.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            UnitButton15.Cursor = Cursors.Hand
            UnitButton15.Margin = New Padding(2, 0, 2, 0)
            UnitButton15.Name = "btnU15"
            UnitButton15.Size = New Size(34, 28)
            UnitButton15.Tag = "15"
            UnitButton15.Text = "15"
            ' 
            ' fpSpread
            ' 
            fpSpread.Dock = DockStyle.Fill
            fpSpread.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            fpSpread.Name = "fpSpread"
            fpSpread.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            ' 
            ' fpHelper
            ' 
            fpHelper.Name = "fpHelper"
            fpHelper.Size = New Size(0, 0)
            fpHelper.Visible = False
            ' 
            ' buttonPanel
            ' 
            buttonPanel.BackColor = Color.FromArgb(CByte(244), CByte(247), CByte(250))
            buttonPanel.Controls.Add(btn입력)
            buttonPanel.Controls.Add(btn삭제)
            buttonPanel.Controls.Add(btn저장적용)
            buttonPanel.Controls.Add(btn증배)
            buttonPanel.Controls.Add(btn감축)
            buttonPanel.Controls.Add(btn되살리기)
            buttonPanel.Controls.Add(btn되살리기우)
            buttonPanel.Controls.Add(lbl자료복원)
            buttonPanel.Controls.Add(btn검인정설정)
            buttonPanel.Controls.Add(btn차시정렬)
            buttonPanel.Controls.Add(btn12학기)
            buttonPanel.Controls.Add(btn출력)
            buttonPanel.Controls.Add(btnFontDown)
            buttonPanel.Controls.Add(btnFontUp)
            buttonPanel.Dock = DockStyle.Bottom
            buttonPanel.Name = "buttonPanel"
            buttonPanel.Size = New Size(1500, 50)
            ' 
            ' btn입력
            ' 
            btn입력.Appearance.BackColor = Color.White
            btn입력.Appearance.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            btn입력.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            btn입력.Appearance.Options.UseBackColor = True
            btn입력.Appearance.Options.UseFont = True
            btn입력.Appearance.Options.UseForeColor = True
            btn입력.Appearance.Options.UseTextOptions = True
            btn입력.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btn입력.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            btn입력.Cursor = Cursors.Hand
            btn입력.Location = New Point(15, 8)
            btn입력.Name = "btn입력"
            btn입력.Size = New Size(110, 32)
            btn입력.Text = "입력(행삽입)"
            ' 
            ' btn삭제
            ' 
            btn삭제.Appearance.BackColor = Color.White
            btn삭제.Appearance.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            btn삭제.Appearance.ForeColor = Color.FromArgb(CByte(192), CByte(57), CByte(43))
            btn삭제.Appearance.Options.UseBackColor = True
            btn삭제.Appearance.Options.UseFont = True
            btn삭제.Appearance.Options.UseForeColor = True
            btn삭제.Appearance.Options.UseTextOptions = True
            btn삭제.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btn삭제.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            btn삭제.Cursor = Cursors.Hand
            btn삭제.Location = New Point(135, 8)
            btn삭제.Name = "btn삭제"
            btn삭제.Size = New Size(80, 32)
            btn삭제.Text = "행 삭제"
            ' 
            ' btn저장적용
            ' 
            btn저장적용.Appearance.BackColor = Color.FromArgb(CByte(47), CByte(168), CByte(79))
            btn저장적용.Appearance.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            btn저장적용.Appearance.ForeColor = Color.White
            btn저장적용.Appearance.Options.UseBackColor = True
            btn저장적용.Appearance.Options.UseFont = True
            btn저장적용.Appearance.Options.UseForeColor = True
            btn저장적용.Appearance.Options.UseTextOptions = True
            btn저장적용.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btn저장적용.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            btn저장적용.Cursor = Cursors.Hand
            btn저장적용.Location = New Point(235, 8)
            btn저장적용.Name = "btn저장적용"
            btn저장적용.Size = New Size(110, 32)
            btn저장적용.Text = "저장(적용)"
            ' 
            ' btn증배
            ' 
            btn증배.Appearance.BackColor = Color.White
            btn증배.Appearance.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            btn증배.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            btn증배.Appearance.Options.UseBackColor = True
            btn증배.Appearance.Options.UseFont = True
            btn증배.Appearance.Options.UseForeColor = True
            btn증배.Appearance.Options.UseTextOptions = True
            btn증배.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btn증배.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            btn증배.Cursor = Cursors.Hand
            btn증배.Location = New Point(370, 8)
            btn증배.Name = "btn증배"
            btn증배.Size = New Size(110, 32)
            btn증배.Text = "시수증배(+)"
            ' 
            ' btn감축
            ' 
            btn감축.Appearance.BackColor = Color.White
            btn감축.Appearance.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            btn감축.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            btn감축.Appearance.Options.UseBackColor = True
            btn감축.Appearance.Options.UseFont = True
            btn감축.Appearance.Options.UseForeColor = True
            btn감축.Appearance.Options.UseTextOptions = True
            btn감축.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btn감축.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            btn감축.Cursor = Cursors.Hand
            btn감축.Location = New Point(490, 8)
            btn감축.Name = "btn감축"
            btn감축.Size = New Size(110, 32)
            btn감축.Text = "시수감축(-)"
            ' 
            ' btn되살리기
            ' 
            btn되살리기.Appearance.BackColor = Color.White
            btn되살리기.Appearance.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
            btn되살리기.Appearance.ForeColor = Color.FromArgb(CByte(120), CByte(80), CByte(180))
            btn되살리기.Appearance.Options.UseBackColor = True
            btn되살리기.Appearance.Options.UseFont = True
            btn되살리기.Appearance.Options.UseForeColor = True
            btn되살리기.Appearance.Options.UseTextOptions = True
            btn되살리기.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btn되살리기.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            btn되살리기.Cursor = Cursors.Hand
            btn되살리기.Location = New Point(625, 8)
            btn되살리기.Name = "btn되살리기"
            btn되살리기.Size = New Size(40, 32)
            btn되살리기.Text = "◀"
            ' 
            ' btn되살리기우
            ' 
            btn되살리기우.Appearance.BackColor = Color.White
            btn되살리기우.Appearance.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
            btn되살리기우.Appearance.ForeColor = Color.FromArgb(CByte(120), CByte(80), CByte(180))
            btn되살리기우.Appearance.Options.UseBackColor = True
            btn되살리기우.Appearance.Options.UseFont = True
            btn되살리기우.Appearance.Options.UseForeColor = True
            btn되살리기우.Appearance.Options.UseTextOptions = True
            btn되살리기우.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btn되살리기우.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            btn되살리기우.Cursor = Cursors.Hand
            btn되살리기우.Location = New Point(670, 8)
            btn되살리기우.Name = "btn되살리기우"
            btn되살리기우.Size = New Size(40, 32)
            btn되살리기우.Text = "▶"
            ' 
            ' lbl자료복원
            ' 
            lbl자료복원.AutoSize = True
            lbl자료복원.Font = New Font("맑은 고딕", 9F)
            lbl자료복원.ForeColor = Color.FromArgb(CByte(120), CByte(80), CByte(180))
            lbl자료복원.Location = New Point(716, 17)
            lbl자료복원.Name = "lbl자료복원"
            lbl자료복원.Text = "자료복원"
            ' 
            ' btn검인정설정
            ' 
            btn검인정설정.Appearance.BackColor = Color.White
            btn검인정설정.Appearance.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            btn검인정설정.Appearance.ForeColor = Color.FromArgb(CByte(150), CByte(100), CByte(30))
            btn검인정설정.Appearance.Options.UseBackColor = True
            btn검인정설정.Appearance.Options.UseFont = True
            btn검인정설정.Appearance.Options.UseForeColor = True
            btn검인정설정.Appearance.Options.UseTextOptions = True
            btn검인정설정.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btn검인정설정.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            btn검인정설정.Cursor = Cursors.Hand
            btn검인정설정.Location = New Point(870, 8)
            btn검인정설정.Name = "btn검인정설정"
            btn검인정설정.Size = New Size(120, 32)
            btn검인정설정.Text = "검인정 설정"
            ' 
            ' btn12학기
            ' 
            btn12학기.Appearance.BackColor = Color.White
            btn12학기.Appearance.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            btn12학기.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            btn12학기.Appearance.Options.UseBackColor = True
            btn12학기.Appearance.Options.UseFont = True
            btn12학기.Appearance.Options.UseForeColor = True
            btn12학기.Appearance.Options.UseTextOptions = True
            btn12학기.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btn12학기.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            btn12학기.Cursor = Cursors.Hand
            btn12학기.Location = New Point(1000, 8)
            btn12학기.Name = "btn12학기"
            btn12학기.Size = New Size(120, 32)
            btn12학기.Text = "1·2학기 나란히"
            ' 
            ' btn차시정렬
            ' 
            btn차시정렬.Appearance.BackColor = Color.White
            btn차시정렬.Appearance.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            btn차시정렬.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            btn차시정렬.Appearance.Options.UseBackColor = True
            btn차시정렬.Appearance.Options.UseFont = True
            btn차시정렬.Appearance.Options.UseForeColor = True
            btn차시정렬.Appearance.Options.UseTextOptions = True
            btn차시정렬.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btn차시정렬.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            btn차시정렬.Cursor = Cursors.Hand
            btn차시정렬.Location = New Point(768, 8)
            btn차시정렬.Name = "btn차시정렬"
            btn차시정렬.Size = New Size(100, 32)
            btn차시정렬.Text = "차시 정렬"
            ' 
            ' btn출력
            ' 
            btn출력.Appearance.BackColor = Color.White
            btn출력.Appearance.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            btn출력.Appearance.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
            btn출력.Appearance.Options.UseBackColor = True
            btn출력.Appearance.Options.UseFont = True
            btn출력.Appearance.Options.UseForeColor = True
            btn출력.Appearance.Options.UseTextOptions = True
            btn출력.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btn출력.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            btn출력.Cursor = Cursors.Hand
            btn출력.Location = New Point(1130, 8)
            btn출력.Name = "btn출력"
            btn출력.Size = New Size(90, 32)
            btn출력.Text = "출력"
            ' 
            ' btnFontDown
            ' 
            btnFontDown.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            btnFontDown.Appearance.BackColor = Color.White
            btnFontDown.Appearance.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            btnFontDown.Appearance.ForeColor = Color.FromArgb(CByte(80), CByte(80), CByte(80))
            btnFontDown.Appearance.Options.UseBackColor = True
            btnFontDown.Appearance.Options.UseFont = True
            btnFontDown.Appearance.Options.UseForeColor = True
            btnFontDown.Appearance.Options.UseTextOptions = True
            btnFontDown.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btnFontDown.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            btnFontDown.Cursor = Cursors.Hand
            btnFontDown.Location = New Point(1370, 8)
            btnFontDown.Name = "btnFontDown"
            btnFontDown.Size = New Size(50, 32)
            btnFontDown.Text = "가-"
            ' 
            ' btnFontUp
            ' 
            btnFontUp.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            btnFontUp.Appearance.BackColor = Color.White
            btnFontUp.Appearance.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            btnFontUp.Appearance.ForeColor = Color.FromArgb(CByte(80), CByte(80), CByte(80))
            btnFontUp.Appearance.Options.UseBackColor = True
            btnFontUp.Appearance.Options.UseFont = True
            btnFontUp.Appearance.Options.UseForeColor = True
            btnFontUp.Appearance.Options.UseTextOptions = True
            btnFontUp.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btnFontUp.ButtonStyle = XtraEditors.Controls.BorderStyles.UltraFlat
            btnFontUp.Cursor = Cursors.Hand
            btnFontUp.Location = New Point(1425, 8)
            btnFontUp.Name = "btnFontUp"
            btnFontUp.Size = New Size(50, 32)
            btnFontUp.Text = "가+"
            ' 
            ' footerPanel
            ' 
            footerPanel.BackColor = Color.FromArgb(CByte(44), CByte(62), CByte(80))
            footerPanel.Controls.Add(footerLabel)
            footerPanel.Dock = DockStyle.Bottom
            footerPanel.Name = "footerPanel"
            footerPanel.Size = New Size(1500, 26)
            ' 
            ' footerLabel
            ' 
            footerLabel.Dock = DockStyle.Fill
            footerLabel.Font = New Font("맑은 고딕", 8.25F)
            footerLabel.ForeColor = Color.FromArgb(CByte(180), CByte(195), CByte(215))
            footerLabel.Name = "footerLabel"
            footerLabel.Text = "  EASYEDU 교육과정 2026  |  전담 교육과정 편집"
            footerLabel.TextAlign = ContentAlignment.MiddleLeft
            ' 
            ' JeondamCurriculumForm
            ' 
            Appearance.Options.UseFont = True
            AutoScaleMode = AutoScaleMode.None
            BackColor = Color.White
            ClientSize = New Size(1500, 860)
            Controls.Add(fpSpread)
            Controls.Add(fpHelper)
            Controls.Add(buttonPanel)
            Controls.Add(footerPanel)
            Controls.Add(infoPanel)
            Controls.Add(publisherPanel)
            Controls.Add(toolPanel)
            Controls.Add(headerPanel)
            Font = New Font("맑은 고딕", 9F)
            StartPosition = FormStartPosition.CenterParent
            Name = "JeondamCurriculumForm"
            Text = "EASYEDU 교육과정 2026 - 전담 교육과정 편집"
            WindowState = FormWindowState.Normal
            headerPanel.ResumeLayout(False)
            publisherPanel.ResumeLayout(False)
            publisherPanel.PerformLayout()
            infoPanel.ResumeLayout(False)
            infoPanel.PerformLayout()
            toolPanel.ResumeLayout(False)
            toolPanel.PerformLayout()
            flowUnits.ResumeLayout(False)
            buttonPanel.ResumeLayout(False)
            footerPanel.ResumeLayout(False)
            CType(cboSubject.Properties, System.ComponentModel.ISupportInitialize).EndInit()
            CType(fpSpread, System.ComponentModel.ISupportInitialize).EndInit()
            CType(fpHelper, System.ComponentModel.ISupportInitialize).EndInit()
            ResumeLayout(False)
        End Sub
    End Class
End Namespace
