Partial Class Form_1Start
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart10()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_1Start))
        '
        'Panel8
        '
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel8.ForeColor = System.Drawing.Color.Black
        Me.Panel8.Location = New System.Drawing.Point(0, 243)
        Me.Panel8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(202, 1181)
        Me.Panel8.TabIndex = 2205
        Me.Panel8.Visible = False
        '
        'B_12
        '
        Me.B_12.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.B_12.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.B_12.FlatAppearance.BorderColor = System.Drawing.Color.LightGray
        Me.B_12.FlatAppearance.BorderSize = 0
        Me.B_12.FlatAppearance.MouseDownBackColor = System.Drawing.Color.SteelBlue
        Me.B_12.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightGray
        Me.B_12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.B_12.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.B_12.ForeColor = System.Drawing.Color.Black
        Me.B_12.Location = New System.Drawing.Point(42, 110)
        Me.B_12.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.B_12.Name = "B_12"
        Me.B_12.Size = New System.Drawing.Size(130, 36)
        Me.B_12.TabIndex = 2172
        Me.B_12.Text = "2022학년도"
        Me.B_12.UseVisualStyleBackColor = False
        '
        'B_16
        '
        Me.B_16.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.B_16.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.B_16.FlatAppearance.BorderColor = System.Drawing.Color.LightGray
        Me.B_16.FlatAppearance.BorderSize = 0
        Me.B_16.FlatAppearance.MouseDownBackColor = System.Drawing.Color.SteelBlue
        Me.B_16.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightGray
        Me.B_16.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.B_16.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.B_16.ForeColor = System.Drawing.Color.Black
        Me.B_16.Location = New System.Drawing.Point(40, 350)
        Me.B_16.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.B_16.Name = "B_16"
        Me.B_16.Size = New System.Drawing.Size(130, 36)
        Me.B_16.TabIndex = 2175
        Me.B_16.Text = "2019학년도"
        Me.B_16.UseVisualStyleBackColor = False
        '
        'B_15
        '
        Me.B_15.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.B_15.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.B_15.FlatAppearance.BorderColor = System.Drawing.Color.LightGray
        Me.B_15.FlatAppearance.BorderSize = 0
        Me.B_15.FlatAppearance.MouseDownBackColor = System.Drawing.Color.SteelBlue
        Me.B_15.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightGray
        Me.B_15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.B_15.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.B_15.ForeColor = System.Drawing.Color.Black
        Me.B_15.Location = New System.Drawing.Point(40, 291)
        Me.B_15.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.B_15.Name = "B_15"
        Me.B_15.Size = New System.Drawing.Size(130, 36)
        Me.B_15.TabIndex = 2174
        Me.B_15.Text = "2019학년도"
        Me.B_15.UseVisualStyleBackColor = False
        '
        'Panel_Lower
        '
        Me.Panel_Lower.BackColor = System.Drawing.Color.White
        Me.Panel_Lower.BackgroundImage = Global.My.Resources.Resource_Messenger.메인화면_하단상태바
        Me.Panel_Lower.Controls.Add(Me.Label4)
        Me.Panel_Lower.Controls.Add(Me.Button13)
        Me.Panel_Lower.Controls.Add(Me.updatetext)
        Me.Panel_Lower.Controls.Add(Me.PictureBox2)
        Me.Panel_Lower.Controls.Add(Me.Button12)
        Me.Panel_Lower.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_Lower.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Panel_Lower.Location = New System.Drawing.Point(0, 1424)
        Me.Panel_Lower.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel_Lower.Name = "Panel_Lower"
        Me.Panel_Lower.Size = New System.Drawing.Size(2960, 34)
        Me.Panel_Lower.TabIndex = 115
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label4.Location = New System.Drawing.Point(1599, 4)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(504, 25)
        Me.Label4.TabIndex = 2165
        Me.Label4.Text = "*더블클릭: 왼쪽으로 복사    *드래그앤드롭 : 오른쪽버튼 사용"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button13
        '
        Me.Button13.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button13.BackColor = System.Drawing.Color.Gainsboro
        Me.Button13.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button13.FlatAppearance.BorderSize = 0
        Me.Button13.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightGray
        Me.Button13.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DarkGray
        Me.Button13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button13.Font = New System.Drawing.Font("맑은 고딕", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button13.ForeColor = System.Drawing.Color.Black
        Me.Button13.Location = New System.Drawing.Point(190, 3)
        Me.Button13.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(180, 30)
        Me.Button13.TabIndex = 2164
        Me.Button13.Text = "원격지원받기"
        Me.Button13.UseVisualStyleBackColor = False
        '
        'updatetext
        '
        Me.updatetext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.updatetext.AutoSize = True
        Me.updatetext.BackColor = System.Drawing.Color.Transparent
        Me.updatetext.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.updatetext.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.updatetext.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.updatetext.Location = New System.Drawing.Point(2768, 6)
        Me.updatetext.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.updatetext.Name = "updatetext"
        Me.updatetext.Size = New System.Drawing.Size(121, 25)
        Me.updatetext.TabIndex = 2140
        Me.updatetext.Text = "schoolnotes.example"
        Me.updatetext.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.SizeNWSE
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(2930, 4)
        Me.PictureBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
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
        Me.Button12.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightGray
        Me.Button12.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DarkGray
        Me.Button12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button12.Font = New System.Drawing.Font("맑은 고딕", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button12.ForeColor = System.Drawing.Color.Black
        Me.Button12.Location = New System.Drawing.Point(2, 3)
        Me.Button12.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(180, 30)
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
        Me.Jin.Size = New System.Drawing.Size(221, 64)
        '
        'sel30
        '
        Me.sel30.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.sel30.ForeColor = System.Drawing.Color.Black
        Me.sel30.Name = "sel30"
        Me.sel30.Size = New System.Drawing.Size(220, 24)
        Me.sel30.Text = "예비신입생로그인"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(217, 6)
        '
        'sel40
        '
        Me.sel40.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.sel40.ForeColor = System.Drawing.Color.Black
        Me.sel40.Name = "sel40"
        Me.sel40.Size = New System.Drawing.Size(220, 24)
        Me.sel40.Text = "진급관리"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(217, 6)
        Me.ToolStripSeparator7.Visible = False
        '
        'Form_1Start
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(144.0!, 144.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(2962, 1460)
        Me.Controls.Add(Me.Panel_OutLine)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MinimumSize = New System.Drawing.Size(1920, 1200)
        Me.Name = "Form_1Start"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "투게더알리미"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.hs.ResumeLayout(False)
        Me.스케줄.ResumeLayout(False)
        Me.Panel_Ttile.ResumeLayout(False)
        Me.Panel_Ttile.PerformLayout()
        Me.cPanel.ResumeLayout(False)
        Me.cPanel.PerformLayout()
        Me.JPanel.ResumeLayout(False)
        Me.JPanel.PerformLayout()
        Me.hPanel.ResumeLayout(False)
        Me.hPanel.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.kPanel.ResumeLayout(False)
        Me.kPanel.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.MYINFO.ResumeLayout(False)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Title, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Max, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Min, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Icon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_OutLine.ResumeLayout(False)
        Me.교과발달.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        CType(Me.FpMy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FpMy_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        CType(Me.FpE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FpE_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel8.ResumeLayout(False)
        Me.Panel_Lower.ResumeLayout(False)
        Me.Panel_Lower.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Jin.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
