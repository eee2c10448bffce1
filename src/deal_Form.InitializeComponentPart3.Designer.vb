Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナ生成のコード "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart3()
		Me.orderValue_Text.Location = New System.Drawing.Point(8, 16)
		Me.orderValue_Text.MaxLength = 0
		Me.orderValue_Text.Name = "orderValue_Text"
		Me.orderValue_Text.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.orderValue_Text.Size = New System.Drawing.Size(73, 19)
		Me.orderValue_Text.TabIndex = 9
		Me.orderValue_Text.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.tangen_Label.BackColor = System.Drawing.SystemColors.Control
		Me.tangen_Label.Cursor = System.Windows.Forms.Cursors.Default
		Me.tangen_Label.ForeColor = System.Drawing.SystemColors.ControlText
		Me.tangen_Label.Location = New System.Drawing.Point(176, 16)
		Me.tangen_Label.Name = "tangen_Label"
		Me.tangen_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.tangen_Label.Size = New System.Drawing.Size(57, 17)
		Me.tangen_Label.TabIndex = 27
		Me._Label1_2.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_2, CType(2, Short))
		Me._Label1_2.Location = New System.Drawing.Point(112, 16)
		Me._Label1_2.Name = "_Label1_2"
		Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_2.Size = New System.Drawing.Size(65, 17)
		Me._Label1_2.TabIndex = 25
		Me._Label1_2.Text = "単元株数："
		Me._Label1_2.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me._Label1_1.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_1, CType(1, Short))
		Me._Label1_1.Location = New System.Drawing.Point(88, 16)
		Me._Label1_1.Name = "_Label1_1"
		Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_1.Size = New System.Drawing.Size(25, 17)
		Me._Label1_1.TabIndex = 23
		Me._Label1_1.Text = "株"
		Me._Label1_9.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_9.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_9, CType(9, Short))
		Me._Label1_9.Location = New System.Drawing.Point(368, 64)
		Me._Label1_9.Name = "_Label1_9"
		Me._Label1_9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_9.Size = New System.Drawing.Size(97, 17)
		Me._Label1_9.TabIndex = 45
		Me._Label1_9.Text = "出来高"
		Me._Label1_9.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me._Label1_8.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_8.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_8, CType(8, Short))
		Me._Label1_8.Location = New System.Drawing.Point(296, 64)
		Me._Label1_8.Name = "_Label1_8"
		Me._Label1_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_8.Size = New System.Drawing.Size(65, 17)
		Me._Label1_8.TabIndex = 44
		Me._Label1_8.Text = "前日比"
		Me._Label1_8.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me._Label1_7.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_7, CType(7, Short))
		Me._Label1_7.Location = New System.Drawing.Point(224, 64)
		Me._Label1_7.Name = "_Label1_7"
		Me._Label1_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_7.Size = New System.Drawing.Size(65, 17)
		Me._Label1_7.TabIndex = 43
		Me._Label1_7.Text = "現在値"
		Me._Label1_7.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me._Label1_6.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_6, CType(6, Short))
		Me._Label1_6.Location = New System.Drawing.Point(152, 64)
		Me._Label1_6.Name = "_Label1_6"
		Me._Label1_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_6.Size = New System.Drawing.Size(65, 17)
		Me._Label1_6.TabIndex = 42
		Me._Label1_6.Text = "安値"
		Me._Label1_6.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me._Label1_5.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_5, CType(5, Short))
		Me._Label1_5.Location = New System.Drawing.Point(80, 64)
		Me._Label1_5.Name = "_Label1_5"
		Me._Label1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_5.Size = New System.Drawing.Size(65, 17)
		Me._Label1_5.TabIndex = 41
		Me._Label1_5.Text = "高値"
		Me._Label1_5.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me._Label1_4.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_4, CType(4, Short))
		Me._Label1_4.Location = New System.Drawing.Point(8, 64)
		Me._Label1_4.Name = "_Label1_4"
		Me._Label1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_4.Size = New System.Drawing.Size(65, 17)
		Me._Label1_4.TabIndex = 34
		Me._Label1_4.Text = "始値"
		Me._Label1_4.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.meigaramei.BackColor = System.Drawing.SystemColors.Control
		Me.meigaramei.Cursor = System.Windows.Forms.Cursors.Default
		Me.meigaramei.ForeColor = System.Drawing.SystemColors.ControlText
		Me.meigaramei.Location = New System.Drawing.Point(48, 24)
		Me.meigaramei.Name = "meigaramei"
		Me.meigaramei.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.meigaramei.Size = New System.Drawing.Size(145, 17)
		Me.meigaramei.TabIndex = 7
		Me.meigaramei.Text = "日立製作所"
		Me.meigara_code.BackColor = System.Drawing.SystemColors.Control
		Me.meigara_code.Cursor = System.Windows.Forms.Cursors.Default
		Me.meigara_code.ForeColor = System.Drawing.SystemColors.ControlText
		Me.meigara_code.Location = New System.Drawing.Point(8, 24)
		Me.meigara_code.Name = "meigara_code"
		Me.meigara_code.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.meigara_code.Size = New System.Drawing.Size(33, 17)
		Me.meigara_code.TabIndex = 6
		Me.oder_Command.BackColor = System.Drawing.SystemColors.Control
		Me.oder_Command.Cursor = System.Windows.Forms.Cursors.Default
		Me.oder_Command.ForeColor = System.Drawing.SystemColors.ControlText
		Me.oder_Command.Location = New System.Drawing.Point(431, 553)
		Me.oder_Command.Name = "oder_Command"
		Me.oder_Command.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.oder_Command.Size = New System.Drawing.Size(57, 25)
		Me.oder_Command.TabIndex = 50
		Me.oder_Command.Text = "注文"
		Me.oder_Command.UseVisualStyleBackColor = False
		Me._SSTab1_TabPage1.BackColor = System.Drawing.SystemColors.Control
		Me._SSTab1_TabPage1.Controls.Add(Me.PositionOrderDateTime_Label)
		Me._SSTab1_TabPage1.Controls.Add(Me.Frame11)
		Me._SSTab1_TabPage1.Controls.Add(Me.oder2_Command)
		Me._SSTab1_TabPage1.Controls.Add(Me.deal2_Frame)
		Me._SSTab1_TabPage1.Controls.Add(Me.positionlist_Frame)
		Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
		Me._SSTab1_TabPage1.Size = New System.Drawing.Size(505, 581)
		Me._SSTab1_TabPage1.TabIndex = 1
		Me._SSTab1_TabPage1.Text = "返済注文"
		Me.PositionOrderDateTime_Label.AutoSize = True
		Me.PositionOrderDateTime_Label.ForeColor = System.Drawing.Color.Blue
		Me.PositionOrderDateTime_Label.Location = New System.Drawing.Point(30, 559)
		Me.PositionOrderDateTime_Label.Name = "PositionOrderDateTime_Label"
		Me.PositionOrderDateTime_Label.Size = New System.Drawing.Size(91, 12)
		Me.PositionOrderDateTime_Label.TabIndex = 132
		Me.PositionOrderDateTime_Label.Text = "返済注文日時 ： "
		Me.PositionOrderDateTime_Label.Visible = False
		Me.Frame11.BackColor = System.Drawing.SystemColors.Control
		Me.Frame11.Controls.Add(Me.search2_Command)
		Me.Frame11.Controls.Add(Me.Frame12)
		Me.Frame11.Controls.Add(Me.accountCd2_Combo)
		Me.Frame11.Controls.Add(Me._Label1_14)
		Me.Frame11.ForeColor = System.Drawing.Color.Blue
		Me.Frame11.Location = New System.Drawing.Point(16, 16)
		Me.Frame11.Name = "Frame11"
		Me.Frame11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame11.Size = New System.Drawing.Size(473, 65)
		Me.Frame11.TabIndex = 87
		Me.Frame11.TabStop = False
		Me.Frame11.Text = "対象銘柄検索"
		Me.search2_Command.BackColor = System.Drawing.SystemColors.Control
		Me.search2_Command.Cursor = System.Windows.Forms.Cursors.Default
		Me.search2_Command.Enabled = False
		Me.search2_Command.ForeColor = System.Drawing.Color.Blue
		Me.search2_Command.Location = New System.Drawing.Point(144, 32)
		Me.search2_Command.Name = "search2_Command"
		Me.search2_Command.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.search2_Command.Size = New System.Drawing.Size(49, 20)
		Me.search2_Command.TabIndex = 97
		Me.search2_Command.Text = "検索"
		Me.search2_Command.UseVisualStyleBackColor = False
		Me.Frame12.BackColor = System.Drawing.SystemColors.Control
		Me.Frame12.Controls.Add(Me._Deal2_Option_1)
		Me.Frame12.Controls.Add(Me._Deal2_Option_3)
		Me.Frame12.Controls.Add(Me._Deal2_Option_2)
		Me.Frame12.Controls.Add(Me._Deal2_Option_0)
		Me.Frame12.ForeColor = System.Drawing.Color.Blue
		Me.Frame12.Location = New System.Drawing.Point(200, 16)
		Me.Frame12.Name = "Frame12"
		Me.Frame12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame12.Size = New System.Drawing.Size(265, 41)
		Me.Frame12.TabIndex = 89
		Me.Frame12.TabStop = False
		Me.Frame12.Text = "取引種別"
		Me._Deal2_Option_1.BackColor = System.Drawing.SystemColors.Control
		Me._Deal2_Option_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Deal2_Option_1.ForeColor = System.Drawing.Color.Blue
		Me.Deal2_Option.SetIndex(Me._Deal2_Option_1, CType(1, Short))
		Me._Deal2_Option_1.Location = New System.Drawing.Point(80, 16)
		Me._Deal2_Option_1.Name = "_Deal2_Option_1"
		Me._Deal2_Option_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Deal2_Option_1.Size = New System.Drawing.Size(65, 17)
		Me._Deal2_Option_1.TabIndex = 90
		Me._Deal2_Option_1.TabStop = True
		Me._Deal2_Option_1.Text = "信用返"
		Me._Deal2_Option_1.UseVisualStyleBackColor = False
		Me._Deal2_Option_3.BackColor = System.Drawing.SystemColors.Control
		Me._Deal2_Option_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Deal2_Option_3.ForeColor = System.Drawing.Color.Blue
		Me.Deal2_Option.SetIndex(Me._Deal2_Option_3, CType(3, Short))
		Me._Deal2_Option_3.Location = New System.Drawing.Point(212, 16)
		Me._Deal2_Option_3.Name = "_Deal2_Option_3"
		Me._Deal2_Option_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Deal2_Option_3.Size = New System.Drawing.Size(49, 17)
		Me._Deal2_Option_3.TabIndex = 226
		Me._Deal2_Option_3.TabStop = True
		Me._Deal2_Option_3.Text = "先物"
		Me._Deal2_Option_3.UseVisualStyleBackColor = False
		Me._Deal2_Option_2.BackColor = System.Drawing.SystemColors.Control
		Me._Deal2_Option_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Deal2_Option_2.ForeColor = System.Drawing.Color.Blue
		Me.Deal2_Option.SetIndex(Me._Deal2_Option_2, CType(2, Short))
		Me._Deal2_Option_2.Location = New System.Drawing.Point(151, 16)
		Me._Deal2_Option_2.Name = "_Deal2_Option_2"
		Me._Deal2_Option_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Deal2_Option_2.Size = New System.Drawing.Size(65, 17)
		Me._Deal2_Option_2.TabIndex = 92
		Me._Deal2_Option_2.TabStop = True
		Me._Deal2_Option_2.Text = "現引渡"
		Me._Deal2_Option_2.UseVisualStyleBackColor = False
		Me._Deal2_Option_0.BackColor = System.Drawing.SystemColors.Control
		Me._Deal2_Option_0.Checked = True
		Me._Deal2_Option_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Deal2_Option_0.ForeColor = System.Drawing.Color.Blue
		Me.Deal2_Option.SetIndex(Me._Deal2_Option_0, CType(0, Short))
		Me._Deal2_Option_0.Location = New System.Drawing.Point(16, 16)
		Me._Deal2_Option_0.Name = "_Deal2_Option_0"
		Me._Deal2_Option_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Deal2_Option_0.Size = New System.Drawing.Size(73, 17)
		Me._Deal2_Option_0.TabIndex = 91
		Me._Deal2_Option_0.TabStop = True
		Me._Deal2_Option_0.Text = "現物売"
		Me._Deal2_Option_0.UseVisualStyleBackColor = False
		Me.accountCd2_Combo.BackColor = System.Drawing.SystemColors.Window
		Me.accountCd2_Combo.Cursor = System.Windows.Forms.Cursors.Default
		Me.accountCd2_Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.accountCd2_Combo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.accountCd2_Combo.Items.AddRange(New Object(){"一般", "特定"})
		Me.accountCd2_Combo.Location = New System.Drawing.Point(64, 32)
		Me.accountCd2_Combo.Name = "accountCd2_Combo"
		Me.accountCd2_Combo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.accountCd2_Combo.Size = New System.Drawing.Size(73, 20)
		Me.accountCd2_Combo.TabIndex = 88
		Me._Label1_14.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_14.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_14.ForeColor = System.Drawing.Color.Blue
		Me.Label1.SetIndex(Me._Label1_14, CType(14, Short))
		Me._Label1_14.Location = New System.Drawing.Point(16, 32)
		Me._Label1_14.Name = "_Label1_14"
		Me._Label1_14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_14.Size = New System.Drawing.Size(41, 17)
		Me._Label1_14.TabIndex = 111
		Me._Label1_14.Text = "口座："
		Me._Label1_14.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.oder2_Command.BackColor = System.Drawing.SystemColors.Control
		Me.oder2_Command.Cursor = System.Windows.Forms.Cursors.Default
		Me.oder2_Command.ForeColor = System.Drawing.Color.Blue
		Me.oder2_Command.Location = New System.Drawing.Point(432, 553)
		Me.oder2_Command.Name = "oder2_Command"
		Me.oder2_Command.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.oder2_Command.Size = New System.Drawing.Size(57, 25)
		Me.oder2_Command.TabIndex = 131
		Me.oder2_Command.Text = "注文"
		Me.oder2_Command.UseVisualStyleBackColor = False
		Me.oder2_Command.Visible = False
		Me.deal2_Frame.BackColor = System.Drawing.SystemColors.Control
		Me.deal2_Frame.Controls.Add(Me.Frame25)
		Me.deal2_Frame.Controls.Add(Me.Futures2_Frame)
		Me.deal2_Frame.Controls.Add(Me.Frame18)
		Me.deal2_Frame.Controls.Add(Me.Frame24)
		Me.deal2_Frame.Controls.Add(Me.Frame23)
		Me.deal2_Frame.Controls.Add(Me.Frame22)
		Me.deal2_Frame.Controls.Add(Me.Frame21)
		Me.deal2_Frame.Controls.Add(Me.Frame20)
		Me.deal2_Frame.Controls.Add(Me.Frame19)
		Me.deal2_Frame.Controls.Add(Me._kakaku2_Text_0)
		Me.deal2_Frame.Controls.Add(Me._kakaku2_Text_1)
		Me.deal2_Frame.Controls.Add(Me._kakaku2_Text_2)
		Me.deal2_Frame.Controls.Add(Me._kakaku2_Text_3)
		Me.deal2_Frame.Controls.Add(Me._kakaku2_Text_4)
		Me.deal2_Frame.Controls.Add(Me._kakaku2_Text_5)
		Me.deal2_Frame.Controls.Add(Me.meigara_code2)
		Me.deal2_Frame.Controls.Add(Me.meigaramei2)
		Me.deal2_Frame.Controls.Add(Me._Label1_35)
		Me.deal2_Frame.Controls.Add(Me._Label1_34)
		Me.deal2_Frame.Controls.Add(Me._Label1_33)
		Me.deal2_Frame.Controls.Add(Me._Label1_32)
		Me.deal2_Frame.Controls.Add(Me._Label1_31)
		Me.deal2_Frame.Controls.Add(Me._Label1_30)
		Me.deal2_Frame.ForeColor = System.Drawing.Color.Blue
		Me.deal2_Frame.Location = New System.Drawing.Point(16, 87)
		Me.deal2_Frame.Name = "deal2_Frame"
		Me.deal2_Frame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.deal2_Frame.Size = New System.Drawing.Size(472, 460)
		Me.deal2_Frame.TabIndex = 129
		Me.deal2_Frame.TabStop = False
		Me.deal2_Frame.Text = "売買条件"
		Me.Frame25.BackColor = System.Drawing.SystemColors.Control
		Me.Frame25.Controls.Add(Me._marketCd2_Option_3)
		Me.Frame25.Controls.Add(Me._marketCd2_Option_2)
		Me.Frame25.Controls.Add(Me._marketCd2_Option_1)
		Me.Frame25.Controls.Add(Me._marketCd2_Option_0)
		Me.Frame25.ForeColor = System.Drawing.Color.Blue
		Me.Frame25.Location = New System.Drawing.Point(200, 16)
		Me.Frame25.Name = "Frame25"
		Me.Frame25.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame25.Size = New System.Drawing.Size(265, 41)
		Me.Frame25.TabIndex = 238
		Me.Frame25.TabStop = False
		Me.Frame25.Text = "市場区分"
		Me._marketCd2_Option_3.BackColor = System.Drawing.SystemColors.Control
		Me._marketCd2_Option_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._marketCd2_Option_3.ForeColor = System.Drawing.Color.Blue
		Me.marketCd2_Option.SetIndex(Me._marketCd2_Option_3, CType(3, Short))
		Me._marketCd2_Option_3.Location = New System.Drawing.Point(208, 16)
		Me._marketCd2_Option_3.Name = "_marketCd2_Option_3"
		Me._marketCd2_Option_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._marketCd2_Option_3.Size = New System.Drawing.Size(49, 19)
		Me._marketCd2_Option_3.TabIndex = 242
		Me._marketCd2_Option_3.TabStop = True
		Me._marketCd2_Option_3.Text = "ＪＱ"
		Me._marketCd2_Option_3.UseVisualStyleBackColor = False
		Me._marketCd2_Option_2.BackColor = System.Drawing.SystemColors.Control
		Me._marketCd2_Option_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._marketCd2_Option_2.ForeColor = System.Drawing.Color.Blue
		Me.marketCd2_Option.SetIndex(Me._marketCd2_Option_2, CType(2, Short))
		Me._marketCd2_Option_2.Location = New System.Drawing.Point(144, 16)
		Me._marketCd2_Option_2.Name = "_marketCd2_Option_2"
		Me._marketCd2_Option_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._marketCd2_Option_2.Size = New System.Drawing.Size(57, 19)
		Me._marketCd2_Option_2.TabIndex = 241
		Me._marketCd2_Option_2.TabStop = True
		Me._marketCd2_Option_2.Text = "ＨＣ"
		Me._marketCd2_Option_2.UseVisualStyleBackColor = False
		Me._marketCd2_Option_1.BackColor = System.Drawing.SystemColors.Control
		Me._marketCd2_Option_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._marketCd2_Option_1.ForeColor = System.Drawing.Color.Blue
		Me.marketCd2_Option.SetIndex(Me._marketCd2_Option_1, CType(1, Short))
		Me._marketCd2_Option_1.Location = New System.Drawing.Point(80, 16)
		Me._marketCd2_Option_1.Name = "_marketCd2_Option_1"
		Me._marketCd2_Option_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._marketCd2_Option_1.Size = New System.Drawing.Size(57, 19)
		Me._marketCd2_Option_1.TabIndex = 240
		Me._marketCd2_Option_1.TabStop = True
		Me._marketCd2_Option_1.Text = "名証"
		Me._marketCd2_Option_1.UseVisualStyleBackColor = False
		Me._marketCd2_Option_0.BackColor = System.Drawing.SystemColors.Control
		Me._marketCd2_Option_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._marketCd2_Option_0.ForeColor = System.Drawing.Color.Blue
		Me.marketCd2_Option.SetIndex(Me._marketCd2_Option_0, CType(0, Short))
		Me._marketCd2_Option_0.Location = New System.Drawing.Point(16, 16)
		Me._marketCd2_Option_0.Name = "_marketCd2_Option_0"
		Me._marketCd2_Option_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._marketCd2_Option_0.Size = New System.Drawing.Size(57, 19)
		Me._marketCd2_Option_0.TabIndex = 239
		Me._marketCd2_Option_0.TabStop = True
		Me._marketCd2_Option_0.Text = "東証"
		Me._marketCd2_Option_0.UseVisualStyleBackColor = False
		Me.Futures2_Frame.BackColor = System.Drawing.SystemColors.Control
		Me.Futures2_Frame.Controls.Add(Me._Futures2_Option_0)
		Me.Futures2_Frame.Controls.Add(Me._Futures2_Option_1)
		Me.Futures2_Frame.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Futures2_Frame.Location = New System.Drawing.Point(200, 16)
		Me.Futures2_Frame.Name = "Futures2_Frame"
		Me.Futures2_Frame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Futures2_Frame.Size = New System.Drawing.Size(265, 41)
		Me.Futures2_Frame.TabIndex = 230
		Me.Futures2_Frame.TabStop = False
		Me.Futures2_Frame.Text = "先物区分"
		Me.Futures2_Frame.Visible = False
		Me._Futures2_Option_0.BackColor = System.Drawing.SystemColors.Control
		Me._Futures2_Option_0.Checked = True
		Me._Futures2_Option_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Futures2_Option_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Futures2_Option.SetIndex(Me._Futures2_Option_0, CType(0, Short))
		Me._Futures2_Option_0.Location = New System.Drawing.Point(16, 16)
		Me._Futures2_Option_0.Name = "_Futures2_Option_0"
		Me._Futures2_Option_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Futures2_Option_0.Size = New System.Drawing.Size(105, 17)
		Me._Futures2_Option_0.TabIndex = 232
		Me._Futures2_Option_0.TabStop = True
		Me._Futures2_Option_0.Text = "先物期近"
		Me._Futures2_Option_0.UseVisualStyleBackColor = False
		Me._Futures2_Option_1.BackColor = System.Drawing.SystemColors.Control
		Me._Futures2_Option_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Futures2_Option_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Futures2_Option.SetIndex(Me._Futures2_Option_1, CType(1, Short))
		Me._Futures2_Option_1.Location = New System.Drawing.Point(144, 16)
		Me._Futures2_Option_1.Name = "_Futures2_Option_1"
		Me._Futures2_Option_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Futures2_Option_1.Size = New System.Drawing.Size(113, 17)
		Me._Futures2_Option_1.TabIndex = 231
		Me._Futures2_Option_1.TabStop = True
		Me._Futures2_Option_1.Text = "先物期先"
		Me._Futures2_Option_1.UseVisualStyleBackColor = False
		Me.Frame18.BackColor = System.Drawing.SystemColors.Control
		Me.Frame18.Controls.Add(Me._kai2_Text_15)
		Me.Frame18.Controls.Add(Me._kai2_Text_14)
		Me.Frame18.Controls.Add(Me._kai2_Text_13)
		Me.Frame18.Controls.Add(Me._kai2_Text_12)
		Me.Frame18.Controls.Add(Me._kai2_Text_11)
		Me.Frame18.Controls.Add(Me._kai2_Text_10)
		Me.Frame18.Controls.Add(Me._kehaine2_Text_15)
		Me.Frame18.Controls.Add(Me._kehaine2_Text_14)
		Me.Frame18.Controls.Add(Me._kehaine2_Text_13)
		Me.Frame18.Controls.Add(Me._kehaine2_Text_12)
		Me.Frame18.Controls.Add(Me._kehaine2_Text_11)
		Me.Frame18.Controls.Add(Me._kehaine2_Text_10)
		Me.Frame18.Controls.Add(Me._uri2_Text_15)
		Me.Frame18.Controls.Add(Me._uri2_Text_14)
		Me.Frame18.Controls.Add(Me._uri2_Text_13)
		Me.Frame18.Controls.Add(Me._uri2_Text_12)
		Me.Frame18.Controls.Add(Me._uri2_Text_11)
		Me.Frame18.Controls.Add(Me._uri2_Text_10)
		Me.Frame18.Controls.Add(Me._uri2_Text_9)
		Me.Frame18.Controls.Add(Me._uri2_Text_8)
		Me.Frame18.Controls.Add(Me._uri2_Text_7)
		Me.Frame18.Controls.Add(Me._uri2_Text_6)
		Me.Frame18.Controls.Add(Me._uri2_Text_5)
		Me.Frame18.Controls.Add(Me._kai2_Text_9)
		Me.Frame18.Controls.Add(Me._kai2_Text_8)
		Me.Frame18.Controls.Add(Me._kai2_Text_7)
		Me.Frame18.Controls.Add(Me._kai2_Text_6)
		Me.Frame18.Controls.Add(Me._kai2_Text_5)
		Me.Frame18.Controls.Add(Me._uri2_Text_4)
		Me.Frame18.Controls.Add(Me._uri2_Text_3)
		Me.Frame18.Controls.Add(Me._uri2_Text_2)
		Me.Frame18.Controls.Add(Me._uri2_Text_1)
		Me.Frame18.Controls.Add(Me._uri2_Text_0)
		Me.Frame18.Controls.Add(Me._kai2_Text_4)
		Me.Frame18.Controls.Add(Me._kai2_Text_3)
		Me.Frame18.Controls.Add(Me._kai2_Text_2)
		Me.Frame18.Controls.Add(Me._kai2_Text_1)
		Me.Frame18.Controls.Add(Me._kai2_Text_0)
		Me.Frame18.Controls.Add(Me._kehaine2_Text_9)
		Me.Frame18.Controls.Add(Me._kehaine2_Text_8)
		Me.Frame18.Controls.Add(Me._kehaine2_Text_7)
		Me.Frame18.Controls.Add(Me._kehaine2_Text_6)
		Me.Frame18.Controls.Add(Me._kehaine2_Text_5)
		Me.Frame18.Controls.Add(Me._kehaine2_Text_4)
		Me.Frame18.Controls.Add(Me._kehaine2_Text_3)
		Me.Frame18.Controls.Add(Me._kehaine2_Text_2)
		Me.Frame18.Controls.Add(Me._kehaine2_Text_1)
		Me.Frame18.Controls.Add(Me._kehaine2_Text_0)
		Me.Frame18.Controls.Add(Me._Label1_23)
		Me.Frame18.Controls.Add(Me._Label1_24)
		Me.Frame18.Controls.Add(Me._Label1_25)
		Me.Frame18.ForeColor = System.Drawing.Color.Blue
		Me.Frame18.Location = New System.Drawing.Point(256, 104)
		Me.Frame18.Name = "Frame18"
		Me.Frame18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame18.Size = New System.Drawing.Size(209, 350)
		Me.Frame18.TabIndex = 169
		Me.Frame18.TabStop = False
		Me.Frame18.Text = "気配値"
		Me._kai2_Text_15.AcceptsReturn = True
		Me._kai2_Text_15.BackColor = System.Drawing.SystemColors.Window
		Me._kai2_Text_15.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai2_Text_15.ForeColor = System.Drawing.Color.Red
		Me.kai2_Text.SetIndex(Me._kai2_Text_15, CType(15, Short))
		Me._kai2_Text_15.Location = New System.Drawing.Point(136, 317)
		Me._kai2_Text_15.MaxLength = 0
		Me._kai2_Text_15.Name = "_kai2_Text_15"
		Me._kai2_Text_15.ReadOnly = True
		Me._kai2_Text_15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai2_Text_15.Size = New System.Drawing.Size(65, 19)
		Me._kai2_Text_15.TabIndex = 220
		Me._kai2_Text_15.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kai2_Text_14.AcceptsReturn = True
		Me._kai2_Text_14.BackColor = System.Drawing.SystemColors.Window
		Me._kai2_Text_14.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai2_Text_14.ForeColor = System.Drawing.Color.Red
		Me.kai2_Text.SetIndex(Me._kai2_Text_14, CType(14, Short))
		Me._kai2_Text_14.Location = New System.Drawing.Point(136, 298)
		Me._kai2_Text_14.MaxLength = 0
		Me._kai2_Text_14.Name = "_kai2_Text_14"
		Me._kai2_Text_14.ReadOnly = True
		Me._kai2_Text_14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai2_Text_14.Size = New System.Drawing.Size(65, 19)
		Me._kai2_Text_14.TabIndex = 219
		Me._kai2_Text_14.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kai2_Text_13.AcceptsReturn = True
		Me._kai2_Text_13.BackColor = System.Drawing.SystemColors.Window
		Me._kai2_Text_13.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai2_Text_13.ForeColor = System.Drawing.Color.Red
		Me.kai2_Text.SetIndex(Me._kai2_Text_13, CType(13, Short))
		Me._kai2_Text_13.Location = New System.Drawing.Point(136, 279)
		Me._kai2_Text_13.MaxLength = 0
		Me._kai2_Text_13.Name = "_kai2_Text_13"
		Me._kai2_Text_13.ReadOnly = True
		Me._kai2_Text_13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai2_Text_13.Size = New System.Drawing.Size(65, 19)
		Me._kai2_Text_13.TabIndex = 218
		Me._kai2_Text_13.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kai2_Text_12.AcceptsReturn = True
		Me._kai2_Text_12.BackColor = System.Drawing.SystemColors.Window
		Me._kai2_Text_12.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai2_Text_12.ForeColor = System.Drawing.Color.Red
		Me.kai2_Text.SetIndex(Me._kai2_Text_12, CType(12, Short))
		Me._kai2_Text_12.Location = New System.Drawing.Point(136, 260)
		Me._kai2_Text_12.MaxLength = 0
		Me._kai2_Text_12.Name = "_kai2_Text_12"
		Me._kai2_Text_12.ReadOnly = True
		Me._kai2_Text_12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai2_Text_12.Size = New System.Drawing.Size(65, 19)
		Me._kai2_Text_12.TabIndex = 217
		Me._kai2_Text_12.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kai2_Text_11.BackColor = System.Drawing.SystemColors.Window
		Me._kai2_Text_11.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai2_Text_11.ForeColor = System.Drawing.Color.Red
		Me.kai2_Text.SetIndex(Me._kai2_Text_11, CType(11, Short))
		Me._kai2_Text_11.Location = New System.Drawing.Point(136, 241)
		Me._kai2_Text_11.MaxLength = 0
		Me._kai2_Text_11.Name = "_kai2_Text_11"
		Me._kai2_Text_11.ReadOnly = True
		Me._kai2_Text_11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai2_Text_11.Size = New System.Drawing.Size(65, 19)
		Me._kai2_Text_11.TabIndex = 216
		Me._kai2_Text_11.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kai2_Text_10.BackColor = System.Drawing.SystemColors.Window
		Me._kai2_Text_10.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai2_Text_10.ForeColor = System.Drawing.Color.Red
		Me.kai2_Text.SetIndex(Me._kai2_Text_10, CType(10, Short))
		Me._kai2_Text_10.Location = New System.Drawing.Point(136, 222)
		Me._kai2_Text_10.MaxLength = 0
		Me._kai2_Text_10.Name = "_kai2_Text_10"
		Me._kai2_Text_10.ReadOnly = True
		Me._kai2_Text_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai2_Text_10.Size = New System.Drawing.Size(65, 19)
		Me._kai2_Text_10.TabIndex = 215
		Me._kai2_Text_10.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kehaine2_Text_15.AcceptsReturn = True
		Me._kehaine2_Text_15.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte),Integer), CType(CType(255, Byte),Integer), CType(CType(192, Byte),Integer))
		Me._kehaine2_Text_15.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kehaine2_Text_15.ForeColor = System.Drawing.SystemColors.WindowText
		Me.kehaine2_Text.SetIndex(Me._kehaine2_Text_15, CType(15, Short))
		Me._kehaine2_Text_15.Location = New System.Drawing.Point(72, 317)
		Me._kehaine2_Text_15.MaxLength = 0
		Me._kehaine2_Text_15.Name = "_kehaine2_Text_15"
		Me._kehaine2_Text_15.ReadOnly = True
		Me._kehaine2_Text_15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kehaine2_Text_15.Size = New System.Drawing.Size(65, 19)
		Me._kehaine2_Text_15.TabIndex = 214
		Me._kehaine2_Text_15.Tag = "15"
		Me._kehaine2_Text_15.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kehaine2_Text_14.AcceptsReturn = True
		Me._kehaine2_Text_14.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte),Integer), CType(CType(255, Byte),Integer), CType(CType(192, Byte),Integer))
		Me._kehaine2_Text_14.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kehaine2_Text_14.ForeColor = System.Drawing.SystemColors.WindowText
		Me.kehaine2_Text.SetIndex(Me._kehaine2_Text_14, CType(14, Short))
		Me._kehaine2_Text_14.Location = New System.Drawing.Point(72, 298)
		Me._kehaine2_Text_14.MaxLength = 0
		Me._kehaine2_Text_14.Name = "_kehaine2_Text_14"
		Me._kehaine2_Text_14.ReadOnly = True
		Me._kehaine2_Text_14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kehaine2_Text_14.Size = New System.Drawing.Size(65, 19)
		Me._kehaine2_Text_14.TabIndex = 213
		Me._kehaine2_Text_14.Tag = "14"
		Me._kehaine2_Text_14.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kehaine2_Text_13.AcceptsReturn = True
		Me._kehaine2_Text_13.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte),Integer), CType(CType(255, Byte),Integer), CType(CType(192, Byte),Integer))
		Me._kehaine2_Text_13.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kehaine2_Text_13.ForeColor = System.Drawing.SystemColors.WindowText
		Me.kehaine2_Text.SetIndex(Me._kehaine2_Text_13, CType(13, Short))
		Me._kehaine2_Text_13.Location = New System.Drawing.Point(72, 279)
		Me._kehaine2_Text_13.MaxLength = 0
		Me._kehaine2_Text_13.Name = "_kehaine2_Text_13"
		Me._kehaine2_Text_13.ReadOnly = True
		Me._kehaine2_Text_13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kehaine2_Text_13.Size = New System.Drawing.Size(65, 19)
		Me._kehaine2_Text_13.TabIndex = 212
		Me._kehaine2_Text_13.Tag = "13"
		Me._kehaine2_Text_13.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kehaine2_Text_12.AcceptsReturn = True
		Me._kehaine2_Text_12.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte),Integer), CType(CType(255, Byte),Integer), CType(CType(192, Byte),Integer))
		Me._kehaine2_Text_12.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kehaine2_Text_12.ForeColor = System.Drawing.SystemColors.WindowText
		Me.kehaine2_Text.SetIndex(Me._kehaine2_Text_12, CType(12, Short))
		Me._kehaine2_Text_12.Location = New System.Drawing.Point(72, 260)
		Me._kehaine2_Text_12.MaxLength = 0
		Me._kehaine2_Text_12.Name = "_kehaine2_Text_12"
		Me._kehaine2_Text_12.ReadOnly = True
		Me._kehaine2_Text_12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kehaine2_Text_12.Size = New System.Drawing.Size(65, 19)
		Me._kehaine2_Text_12.TabIndex = 211
		Me._kehaine2_Text_12.Tag = "12"
		Me._kehaine2_Text_12.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kehaine2_Text_11.AcceptsReturn = True
		Me._kehaine2_Text_11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte),Integer), CType(CType(255, Byte),Integer), CType(CType(192, Byte),Integer))
		Me._kehaine2_Text_11.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kehaine2_Text_11.ForeColor = System.Drawing.SystemColors.WindowText
		Me.kehaine2_Text.SetIndex(Me._kehaine2_Text_11, CType(11, Short))
		Me._kehaine2_Text_11.Location = New System.Drawing.Point(72, 241)
		Me._kehaine2_Text_11.MaxLength = 0
		Me._kehaine2_Text_11.Name = "_kehaine2_Text_11"
		Me._kehaine2_Text_11.ReadOnly = True
		Me._kehaine2_Text_11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kehaine2_Text_11.Size = New System.Drawing.Size(65, 19)
		Me._kehaine2_Text_11.TabIndex = 210
		Me._kehaine2_Text_11.Tag = "11"
		Me._kehaine2_Text_11.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kehaine2_Text_10.AcceptsReturn = True
		Me._kehaine2_Text_10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte),Integer), CType(CType(255, Byte),Integer), CType(CType(192, Byte),Integer))
		Me._kehaine2_Text_10.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kehaine2_Text_10.ForeColor = System.Drawing.SystemColors.WindowText
		Me.kehaine2_Text.SetIndex(Me._kehaine2_Text_10, CType(10, Short))
		Me._kehaine2_Text_10.Location = New System.Drawing.Point(72, 222)
		Me._kehaine2_Text_10.MaxLength = 0
		Me._kehaine2_Text_10.Name = "_kehaine2_Text_10"
		Me._kehaine2_Text_10.ReadOnly = True
		Me._kehaine2_Text_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kehaine2_Text_10.Size = New System.Drawing.Size(65, 19)
		Me._kehaine2_Text_10.TabIndex = 209
		Me._kehaine2_Text_10.Tag = "10"
		Me._kehaine2_Text_10.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._uri2_Text_15.AcceptsReturn = True
		Me._uri2_Text_15.BackColor = System.Drawing.SystemColors.Window
		Me._uri2_Text_15.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._uri2_Text_15.ForeColor = System.Drawing.Color.Blue
		Me.uri2_Text.SetIndex(Me._uri2_Text_15, CType(15, Short))
		Me._uri2_Text_15.Location = New System.Drawing.Point(8, 317)
		Me._uri2_Text_15.MaxLength = 0
		Me._uri2_Text_15.Name = "_uri2_Text_15"
		Me._uri2_Text_15.ReadOnly = True
		Me._uri2_Text_15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._uri2_Text_15.Size = New System.Drawing.Size(65, 19)
		Me._uri2_Text_15.TabIndex = 208
		Me._uri2_Text_15.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._uri2_Text_14.AcceptsReturn = True
		Me._uri2_Text_14.BackColor = System.Drawing.SystemColors.Window
		Me._uri2_Text_14.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._uri2_Text_14.ForeColor = System.Drawing.Color.Blue
		Me.uri2_Text.SetIndex(Me._uri2_Text_14, CType(14, Short))
		Me._uri2_Text_14.Location = New System.Drawing.Point(8, 298)
		Me._uri2_Text_14.MaxLength = 0
		Me._uri2_Text_14.Name = "_uri2_Text_14"
		Me._uri2_Text_14.ReadOnly = True
		Me._uri2_Text_14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._uri2_Text_14.Size = New System.Drawing.Size(65, 19)
		Me._uri2_Text_14.TabIndex = 207
		Me._uri2_Text_14.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._uri2_Text_13.AcceptsReturn = True
		Me._uri2_Text_13.BackColor = System.Drawing.SystemColors.Window
		Me._uri2_Text_13.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._uri2_Text_13.ForeColor = System.Drawing.Color.Blue
		Me.uri2_Text.SetIndex(Me._uri2_Text_13, CType(13, Short))
		Me._uri2_Text_13.Location = New System.Drawing.Point(8, 279)
		Me._uri2_Text_13.MaxLength = 0
		Me._uri2_Text_13.Name = "_uri2_Text_13"
		Me._uri2_Text_13.ReadOnly = True
		Me._uri2_Text_13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._uri2_Text_13.Size = New System.Drawing.Size(65, 19)
		Me._uri2_Text_13.TabIndex = 206
		Me._uri2_Text_13.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._uri2_Text_12.AcceptsReturn = True
		Me._uri2_Text_12.BackColor = System.Drawing.SystemColors.Window
		Me._uri2_Text_12.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._uri2_Text_12.ForeColor = System.Drawing.Color.Blue
		Me.uri2_Text.SetIndex(Me._uri2_Text_12, CType(12, Short))
		Me._uri2_Text_12.Location = New System.Drawing.Point(8, 260)
		Me._uri2_Text_12.MaxLength = 0
		Me._uri2_Text_12.Name = "_uri2_Text_12"
		Me._uri2_Text_12.ReadOnly = True
		Me._uri2_Text_12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._uri2_Text_12.Size = New System.Drawing.Size(65, 19)
		Me._uri2_Text_12.TabIndex = 205
		Me._uri2_Text_12.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._uri2_Text_11.AcceptsReturn = True
		Me._uri2_Text_11.BackColor = System.Drawing.SystemColors.Window
		Me._uri2_Text_11.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._uri2_Text_11.ForeColor = System.Drawing.Color.Blue
		Me.uri2_Text.SetIndex(Me._uri2_Text_11, CType(11, Short))
		Me._uri2_Text_11.Location = New System.Drawing.Point(8, 241)
		Me._uri2_Text_11.MaxLength = 0
		Me._uri2_Text_11.Name = "_uri2_Text_11"
		Me._uri2_Text_11.ReadOnly = True
		Me._uri2_Text_11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._uri2_Text_11.Size = New System.Drawing.Size(65, 19)
		Me._uri2_Text_11.TabIndex = 204
		Me._uri2_Text_11.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._uri2_Text_10.AcceptsReturn = True
		Me._uri2_Text_10.BackColor = System.Drawing.SystemColors.Window
		Me._uri2_Text_10.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._uri2_Text_10.ForeColor = System.Drawing.Color.Blue
		Me.uri2_Text.SetIndex(Me._uri2_Text_10, CType(10, Short))
		Me._uri2_Text_10.Location = New System.Drawing.Point(8, 222)
		Me._uri2_Text_10.MaxLength = 0
		Me._uri2_Text_10.Name = "_uri2_Text_10"
		Me._uri2_Text_10.ReadOnly = True
		Me._uri2_Text_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._uri2_Text_10.Size = New System.Drawing.Size(65, 19)
		Me._uri2_Text_10.TabIndex = 203
		Me._uri2_Text_10.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._uri2_Text_9.AcceptsReturn = True
		Me._uri2_Text_9.BackColor = System.Drawing.SystemColors.Window
		Me._uri2_Text_9.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._uri2_Text_9.ForeColor = System.Drawing.Color.Blue
		Me.uri2_Text.SetIndex(Me._uri2_Text_9, CType(9, Short))
		Me._uri2_Text_9.Location = New System.Drawing.Point(8, 203)
		Me._uri2_Text_9.MaxLength = 0
		Me._uri2_Text_9.Name = "_uri2_Text_9"
		Me._uri2_Text_9.ReadOnly = True
		Me._uri2_Text_9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._uri2_Text_9.Size = New System.Drawing.Size(65, 19)
		Me._uri2_Text_9.TabIndex = 199
		Me._uri2_Text_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._uri2_Text_8.AcceptsReturn = True
		Me._uri2_Text_8.BackColor = System.Drawing.SystemColors.Window
		Me._uri2_Text_8.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._uri2_Text_8.ForeColor = System.Drawing.Color.Blue
		Me.uri2_Text.SetIndex(Me._uri2_Text_8, CType(8, Short))
		Me._uri2_Text_8.Location = New System.Drawing.Point(8, 184)
		Me._uri2_Text_8.MaxLength = 0
		Me._uri2_Text_8.Name = "_uri2_Text_8"
		Me._uri2_Text_8.ReadOnly = True
		Me._uri2_Text_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._uri2_Text_8.Size = New System.Drawing.Size(65, 19)
		Me._uri2_Text_8.TabIndex = 198
		Me._uri2_Text_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._uri2_Text_7.AcceptsReturn = True
		Me._uri2_Text_7.BackColor = System.Drawing.SystemColors.Window
		Me._uri2_Text_7.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._uri2_Text_7.ForeColor = System.Drawing.Color.Blue
		Me.uri2_Text.SetIndex(Me._uri2_Text_7, CType(7, Short))
		Me._uri2_Text_7.Location = New System.Drawing.Point(8, 165)
		Me._uri2_Text_7.MaxLength = 0
		Me._uri2_Text_7.Name = "_uri2_Text_7"
		Me._uri2_Text_7.ReadOnly = True
		Me._uri2_Text_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._uri2_Text_7.Size = New System.Drawing.Size(65, 19)
		Me._uri2_Text_7.TabIndex = 197
		Me._uri2_Text_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._uri2_Text_6.AcceptsReturn = True
		Me._uri2_Text_6.BackColor = System.Drawing.SystemColors.Window
		Me._uri2_Text_6.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._uri2_Text_6.ForeColor = System.Drawing.Color.Blue
		Me.uri2_Text.SetIndex(Me._uri2_Text_6, CType(6, Short))
		Me._uri2_Text_6.Location = New System.Drawing.Point(8, 146)
		Me._uri2_Text_6.MaxLength = 0
		Me._uri2_Text_6.Name = "_uri2_Text_6"
		Me._uri2_Text_6.ReadOnly = True
		Me._uri2_Text_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._uri2_Text_6.Size = New System.Drawing.Size(65, 19)
		Me._uri2_Text_6.TabIndex = 196
		Me._uri2_Text_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._uri2_Text_5.AcceptsReturn = True
		Me._uri2_Text_5.BackColor = System.Drawing.SystemColors.Window
		Me._uri2_Text_5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._uri2_Text_5.ForeColor = System.Drawing.Color.Blue
		Me.uri2_Text.SetIndex(Me._uri2_Text_5, CType(5, Short))
		Me._uri2_Text_5.Location = New System.Drawing.Point(8, 127)
		Me._uri2_Text_5.MaxLength = 0
		Me._uri2_Text_5.Name = "_uri2_Text_5"
		Me._uri2_Text_5.ReadOnly = True
		Me._uri2_Text_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._uri2_Text_5.Size = New System.Drawing.Size(65, 19)
		Me._uri2_Text_5.TabIndex = 195
		Me._uri2_Text_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kai2_Text_9.AcceptsReturn = True
		Me._kai2_Text_9.BackColor = System.Drawing.SystemColors.Window
		Me._kai2_Text_9.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai2_Text_9.ForeColor = System.Drawing.Color.Red
		Me.kai2_Text.SetIndex(Me._kai2_Text_9, CType(9, Short))
		Me._kai2_Text_9.Location = New System.Drawing.Point(136, 203)
		Me._kai2_Text_9.MaxLength = 0
		Me._kai2_Text_9.Name = "_kai2_Text_9"
		Me._kai2_Text_9.ReadOnly = True
		Me._kai2_Text_9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai2_Text_9.Size = New System.Drawing.Size(65, 19)
		Me._kai2_Text_9.TabIndex = 194
		Me._kai2_Text_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kai2_Text_8.AcceptsReturn = True
		Me._kai2_Text_8.BackColor = System.Drawing.SystemColors.Window
		Me._kai2_Text_8.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai2_Text_8.ForeColor = System.Drawing.Color.Red
		Me.kai2_Text.SetIndex(Me._kai2_Text_8, CType(8, Short))
		Me._kai2_Text_8.Location = New System.Drawing.Point(136, 184)
		Me._kai2_Text_8.MaxLength = 0
		Me._kai2_Text_8.Name = "_kai2_Text_8"
		Me._kai2_Text_8.ReadOnly = True
		Me._kai2_Text_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai2_Text_8.Size = New System.Drawing.Size(65, 19)
		Me._kai2_Text_8.TabIndex = 193
		Me._kai2_Text_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kai2_Text_7.AcceptsReturn = True
		Me._kai2_Text_7.BackColor = System.Drawing.SystemColors.Window
		Me._kai2_Text_7.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai2_Text_7.ForeColor = System.Drawing.Color.Red
		Me.kai2_Text.SetIndex(Me._kai2_Text_7, CType(7, Short))
		Me._kai2_Text_7.Location = New System.Drawing.Point(136, 165)
		Me._kai2_Text_7.MaxLength = 0
		Me._kai2_Text_7.Name = "_kai2_Text_7"
		Me._kai2_Text_7.ReadOnly = True
		Me._kai2_Text_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai2_Text_7.Size = New System.Drawing.Size(65, 19)
		Me._kai2_Text_7.TabIndex = 192
		Me._kai2_Text_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kai2_Text_6.AcceptsReturn = True
		Me._kai2_Text_6.BackColor = System.Drawing.SystemColors.Window
		Me._kai2_Text_6.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai2_Text_6.ForeColor = System.Drawing.Color.Red
		Me.kai2_Text.SetIndex(Me._kai2_Text_6, CType(6, Short))
		Me._kai2_Text_6.Location = New System.Drawing.Point(136, 146)
		Me._kai2_Text_6.MaxLength = 0
		Me._kai2_Text_6.Name = "_kai2_Text_6"
		Me._kai2_Text_6.ReadOnly = True
		Me._kai2_Text_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai2_Text_6.Size = New System.Drawing.Size(65, 19)
		Me._kai2_Text_6.TabIndex = 191
		Me._kai2_Text_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kai2_Text_5.AcceptsReturn = True
		Me._kai2_Text_5.BackColor = System.Drawing.SystemColors.Window
		Me._kai2_Text_5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai2_Text_5.ForeColor = System.Drawing.Color.Red
		Me.kai2_Text.SetIndex(Me._kai2_Text_5, CType(5, Short))
		Me._kai2_Text_5.Location = New System.Drawing.Point(136, 127)
		Me._kai2_Text_5.MaxLength = 0
		Me._kai2_Text_5.Name = "_kai2_Text_5"
		Me._kai2_Text_5.ReadOnly = True
		Me._kai2_Text_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai2_Text_5.Size = New System.Drawing.Size(65, 19)
		Me._kai2_Text_5.TabIndex = 190
		Me._kai2_Text_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._uri2_Text_4.AcceptsReturn = True
		Me._uri2_Text_4.BackColor = System.Drawing.SystemColors.Window
		Me._uri2_Text_4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._uri2_Text_4.ForeColor = System.Drawing.Color.Blue
		Me.uri2_Text.SetIndex(Me._uri2_Text_4, CType(4, Short))
		Me._uri2_Text_4.Location = New System.Drawing.Point(8, 108)
		Me._uri2_Text_4.MaxLength = 0
		Me._uri2_Text_4.Name = "_uri2_Text_4"
		Me._uri2_Text_4.ReadOnly = True
		Me._uri2_Text_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._uri2_Text_4.Size = New System.Drawing.Size(65, 19)
		Me._uri2_Text_4.TabIndex = 189
		Me._uri2_Text_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._uri2_Text_3.AcceptsReturn = True
		Me._uri2_Text_3.BackColor = System.Drawing.SystemColors.Window
		Me._uri2_Text_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._uri2_Text_3.ForeColor = System.Drawing.Color.Blue
		Me.uri2_Text.SetIndex(Me._uri2_Text_3, CType(3, Short))
		Me._uri2_Text_3.Location = New System.Drawing.Point(8, 89)
		Me._uri2_Text_3.MaxLength = 0
		Me._uri2_Text_3.Name = "_uri2_Text_3"
		Me._uri2_Text_3.ReadOnly = True
		Me._uri2_Text_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._uri2_Text_3.Size = New System.Drawing.Size(65, 19)
		Me._uri2_Text_3.TabIndex = 188
		Me._uri2_Text_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._uri2_Text_2.AcceptsReturn = True
		Me._uri2_Text_2.BackColor = System.Drawing.SystemColors.Window
		Me._uri2_Text_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._uri2_Text_2.ForeColor = System.Drawing.Color.Blue
		Me.uri2_Text.SetIndex(Me._uri2_Text_2, CType(2, Short))
		Me._uri2_Text_2.Location = New System.Drawing.Point(8, 70)
		Me._uri2_Text_2.MaxLength = 0
		Me._uri2_Text_2.Name = "_uri2_Text_2"
		Me._uri2_Text_2.ReadOnly = True
		Me._uri2_Text_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._uri2_Text_2.Size = New System.Drawing.Size(65, 19)
		Me._uri2_Text_2.TabIndex = 187
		Me._uri2_Text_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._uri2_Text_1.AcceptsReturn = True
		Me._uri2_Text_1.BackColor = System.Drawing.SystemColors.Window
		Me._uri2_Text_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._uri2_Text_1.ForeColor = System.Drawing.Color.Blue
		Me.uri2_Text.SetIndex(Me._uri2_Text_1, CType(1, Short))
		Me._uri2_Text_1.Location = New System.Drawing.Point(8, 51)
		Me._uri2_Text_1.MaxLength = 0
		Me._uri2_Text_1.Name = "_uri2_Text_1"
		Me._uri2_Text_1.ReadOnly = True
		Me._uri2_Text_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._uri2_Text_1.Size = New System.Drawing.Size(65, 19)
		Me._uri2_Text_1.TabIndex = 186
		Me._uri2_Text_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._uri2_Text_0.AcceptsReturn = True
		Me._uri2_Text_0.BackColor = System.Drawing.SystemColors.Window
		Me._uri2_Text_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._uri2_Text_0.ForeColor = System.Drawing.Color.Blue
		Me.uri2_Text.SetIndex(Me._uri2_Text_0, CType(0, Short))
		Me._uri2_Text_0.Location = New System.Drawing.Point(8, 32)
		Me._uri2_Text_0.MaxLength = 0
		Me._uri2_Text_0.Name = "_uri2_Text_0"
		Me._uri2_Text_0.ReadOnly = True
		Me._uri2_Text_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._uri2_Text_0.Size = New System.Drawing.Size(65, 19)
		Me._uri2_Text_0.TabIndex = 185
		Me._uri2_Text_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kai2_Text_4.AcceptsReturn = True
		Me._kai2_Text_4.BackColor = System.Drawing.SystemColors.Window
		Me._kai2_Text_4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai2_Text_4.ForeColor = System.Drawing.Color.Red
		Me.kai2_Text.SetIndex(Me._kai2_Text_4, CType(4, Short))
		Me._kai2_Text_4.Location = New System.Drawing.Point(136, 108)
		Me._kai2_Text_4.MaxLength = 0
		Me._kai2_Text_4.Name = "_kai2_Text_4"
		Me._kai2_Text_4.ReadOnly = True
		Me._kai2_Text_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai2_Text_4.Size = New System.Drawing.Size(65, 19)
		Me._kai2_Text_4.TabIndex = 184
		Me._kai2_Text_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kai2_Text_3.AcceptsReturn = True
		Me._kai2_Text_3.BackColor = System.Drawing.SystemColors.Window
		Me._kai2_Text_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai2_Text_3.ForeColor = System.Drawing.Color.Red
		Me.kai2_Text.SetIndex(Me._kai2_Text_3, CType(3, Short))
		Me._kai2_Text_3.Location = New System.Drawing.Point(136, 89)
		Me._kai2_Text_3.MaxLength = 0
		Me._kai2_Text_3.Name = "_kai2_Text_3"
		Me._kai2_Text_3.ReadOnly = True
		Me._kai2_Text_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai2_Text_3.Size = New System.Drawing.Size(65, 19)
		Me._kai2_Text_3.TabIndex = 183
		Me._kai2_Text_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kai2_Text_2.AcceptsReturn = True
		Me._kai2_Text_2.BackColor = System.Drawing.SystemColors.Window
		Me._kai2_Text_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai2_Text_2.ForeColor = System.Drawing.Color.Red
		Me.kai2_Text.SetIndex(Me._kai2_Text_2, CType(2, Short))
		Me._kai2_Text_2.Location = New System.Drawing.Point(136, 70)
		Me._kai2_Text_2.MaxLength = 0
		Me._kai2_Text_2.Name = "_kai2_Text_2"
		Me._kai2_Text_2.ReadOnly = True
		Me._kai2_Text_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai2_Text_2.Size = New System.Drawing.Size(65, 19)
		Me._kai2_Text_2.TabIndex = 182
		Me._kai2_Text_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kai2_Text_1.AcceptsReturn = True
		Me._kai2_Text_1.BackColor = System.Drawing.SystemColors.Window
		Me._kai2_Text_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai2_Text_1.ForeColor = System.Drawing.Color.Red
		Me.kai2_Text.SetIndex(Me._kai2_Text_1, CType(1, Short))
		Me._kai2_Text_1.Location = New System.Drawing.Point(136, 51)
		Me._kai2_Text_1.MaxLength = 0
		Me._kai2_Text_1.Name = "_kai2_Text_1"
		Me._kai2_Text_1.ReadOnly = True
		Me._kai2_Text_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai2_Text_1.Size = New System.Drawing.Size(65, 19)
		Me._kai2_Text_1.TabIndex = 181
		Me._kai2_Text_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._kai2_Text_0.AcceptsReturn = True
		Me._kai2_Text_0.BackColor = System.Drawing.SystemColors.Window
		Me._kai2_Text_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai2_Text_0.ForeColor = System.Drawing.Color.Red
		Me.kai2_Text.SetIndex(Me._kai2_Text_0, CType(0, Short))
		Me._kai2_Text_0.Location = New System.Drawing.Point(136, 32)
		Me._kai2_Text_0.MaxLength = 0
		Me._kai2_Text_0.Name = "_kai2_Text_0"
		Me._kai2_Text_0.ReadOnly = True
		Me._kai2_Text_0.RightToLeft = System.Windows.Forms.RightToLeft.No
	End Sub
#End Region 
End Class
