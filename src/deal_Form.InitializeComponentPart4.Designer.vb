Partial Class deal_Form
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(deal_Form))
        Me._kai2_Text_0.Size = New System.Drawing.Size(65, 19)
        Me._kai2_Text_0.TabIndex = 180
        Me._kai2_Text_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._kehaine2_Text_9.AcceptsReturn = True
        Me._kehaine2_Text_9.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._kehaine2_Text_9.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._kehaine2_Text_9.ForeColor = System.Drawing.SystemColors.WindowText
        Me.kehaine2_Text.SetIndex(Me._kehaine2_Text_9, CType(9, Short))
        Me._kehaine2_Text_9.Location = New System.Drawing.Point(72, 203)
        Me._kehaine2_Text_9.MaxLength = 0
        Me._kehaine2_Text_9.Name = "_kehaine2_Text_9"
        Me._kehaine2_Text_9.ReadOnly = True
        Me._kehaine2_Text_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._kehaine2_Text_9.Size = New System.Drawing.Size(65, 19)
        Me._kehaine2_Text_9.TabIndex = 179
        Me._kehaine2_Text_9.Tag = "9"
        Me._kehaine2_Text_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._kehaine2_Text_8.AcceptsReturn = True
        Me._kehaine2_Text_8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._kehaine2_Text_8.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._kehaine2_Text_8.ForeColor = System.Drawing.SystemColors.WindowText
        Me.kehaine2_Text.SetIndex(Me._kehaine2_Text_8, CType(8, Short))
        Me._kehaine2_Text_8.Location = New System.Drawing.Point(72, 184)
        Me._kehaine2_Text_8.MaxLength = 0
        Me._kehaine2_Text_8.Name = "_kehaine2_Text_8"
        Me._kehaine2_Text_8.ReadOnly = True
        Me._kehaine2_Text_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._kehaine2_Text_8.Size = New System.Drawing.Size(65, 19)
        Me._kehaine2_Text_8.TabIndex = 178
        Me._kehaine2_Text_8.Tag = "8"
        Me._kehaine2_Text_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._kehaine2_Text_7.AcceptsReturn = True
        Me._kehaine2_Text_7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._kehaine2_Text_7.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._kehaine2_Text_7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.kehaine2_Text.SetIndex(Me._kehaine2_Text_7, CType(7, Short))
        Me._kehaine2_Text_7.Location = New System.Drawing.Point(72, 165)
        Me._kehaine2_Text_7.MaxLength = 0
        Me._kehaine2_Text_7.Name = "_kehaine2_Text_7"
        Me._kehaine2_Text_7.ReadOnly = True
        Me._kehaine2_Text_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._kehaine2_Text_7.Size = New System.Drawing.Size(65, 19)
        Me._kehaine2_Text_7.TabIndex = 177
        Me._kehaine2_Text_7.Tag = "7"
        Me._kehaine2_Text_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._kehaine2_Text_6.AcceptsReturn = True
        Me._kehaine2_Text_6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._kehaine2_Text_6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._kehaine2_Text_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.kehaine2_Text.SetIndex(Me._kehaine2_Text_6, CType(6, Short))
        Me._kehaine2_Text_6.Location = New System.Drawing.Point(72, 146)
        Me._kehaine2_Text_6.MaxLength = 0
        Me._kehaine2_Text_6.Name = "_kehaine2_Text_6"
        Me._kehaine2_Text_6.ReadOnly = True
        Me._kehaine2_Text_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._kehaine2_Text_6.Size = New System.Drawing.Size(65, 19)
        Me._kehaine2_Text_6.TabIndex = 176
        Me._kehaine2_Text_6.Tag = "6"
        Me._kehaine2_Text_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._kehaine2_Text_5.AcceptsReturn = True
        Me._kehaine2_Text_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._kehaine2_Text_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._kehaine2_Text_5.ForeColor = System.Drawing.Color.Red
        Me.kehaine2_Text.SetIndex(Me._kehaine2_Text_5, CType(5, Short))
        Me._kehaine2_Text_5.Location = New System.Drawing.Point(72, 127)
        Me._kehaine2_Text_5.MaxLength = 0
        Me._kehaine2_Text_5.Name = "_kehaine2_Text_5"
        Me._kehaine2_Text_5.ReadOnly = True
        Me._kehaine2_Text_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._kehaine2_Text_5.Size = New System.Drawing.Size(65, 19)
        Me._kehaine2_Text_5.TabIndex = 175
        Me._kehaine2_Text_5.Tag = "5"
        Me._kehaine2_Text_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._kehaine2_Text_4.AcceptsReturn = True
        Me._kehaine2_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._kehaine2_Text_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._kehaine2_Text_4.ForeColor = System.Drawing.Color.Blue
        Me.kehaine2_Text.SetIndex(Me._kehaine2_Text_4, CType(4, Short))
        Me._kehaine2_Text_4.Location = New System.Drawing.Point(72, 108)
        Me._kehaine2_Text_4.MaxLength = 0
        Me._kehaine2_Text_4.Name = "_kehaine2_Text_4"
        Me._kehaine2_Text_4.ReadOnly = True
        Me._kehaine2_Text_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._kehaine2_Text_4.Size = New System.Drawing.Size(65, 19)
        Me._kehaine2_Text_4.TabIndex = 174
        Me._kehaine2_Text_4.Tag = "4"
        Me._kehaine2_Text_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._kehaine2_Text_3.AcceptsReturn = True
        Me._kehaine2_Text_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._kehaine2_Text_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._kehaine2_Text_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.kehaine2_Text.SetIndex(Me._kehaine2_Text_3, CType(3, Short))
        Me._kehaine2_Text_3.Location = New System.Drawing.Point(72, 89)
        Me._kehaine2_Text_3.MaxLength = 0
        Me._kehaine2_Text_3.Name = "_kehaine2_Text_3"
        Me._kehaine2_Text_3.ReadOnly = True
        Me._kehaine2_Text_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._kehaine2_Text_3.Size = New System.Drawing.Size(65, 19)
        Me._kehaine2_Text_3.TabIndex = 173
        Me._kehaine2_Text_3.Tag = "3"
        Me._kehaine2_Text_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._kehaine2_Text_2.AcceptsReturn = True
        Me._kehaine2_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._kehaine2_Text_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._kehaine2_Text_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.kehaine2_Text.SetIndex(Me._kehaine2_Text_2, CType(2, Short))
        Me._kehaine2_Text_2.Location = New System.Drawing.Point(72, 70)
        Me._kehaine2_Text_2.MaxLength = 0
        Me._kehaine2_Text_2.Name = "_kehaine2_Text_2"
        Me._kehaine2_Text_2.ReadOnly = True
        Me._kehaine2_Text_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._kehaine2_Text_2.Size = New System.Drawing.Size(65, 19)
        Me._kehaine2_Text_2.TabIndex = 172
        Me._kehaine2_Text_2.Tag = "2"
        Me._kehaine2_Text_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._kehaine2_Text_1.AcceptsReturn = True
        Me._kehaine2_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._kehaine2_Text_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._kehaine2_Text_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.kehaine2_Text.SetIndex(Me._kehaine2_Text_1, CType(1, Short))
        Me._kehaine2_Text_1.Location = New System.Drawing.Point(72, 51)
        Me._kehaine2_Text_1.MaxLength = 0
        Me._kehaine2_Text_1.Name = "_kehaine2_Text_1"
        Me._kehaine2_Text_1.ReadOnly = True
        Me._kehaine2_Text_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._kehaine2_Text_1.Size = New System.Drawing.Size(65, 19)
        Me._kehaine2_Text_1.TabIndex = 171
        Me._kehaine2_Text_1.Tag = "1"
        Me._kehaine2_Text_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._kehaine2_Text_0.AcceptsReturn = True
        Me._kehaine2_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._kehaine2_Text_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._kehaine2_Text_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.kehaine2_Text.SetIndex(Me._kehaine2_Text_0, CType(0, Short))
        Me._kehaine2_Text_0.Location = New System.Drawing.Point(72, NTP_RECV_TIMESTAMP)
        Me._kehaine2_Text_0.MaxLength = 0
        Me._kehaine2_Text_0.Name = "_kehaine2_Text_0"
        Me._kehaine2_Text_0.ReadOnly = True
        Me._kehaine2_Text_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._kehaine2_Text_0.Size = New System.Drawing.Size(65, 19)
        Me._kehaine2_Text_0.TabIndex = 170
        Me._kehaine2_Text_0.Tag = "0"
        Me._kehaine2_Text_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._Label1_23.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_23.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_23.ForeColor = System.Drawing.Color.Blue
        Me.Label1.SetIndex(Me._Label1_23, CType(23, Short))
        Me._Label1_23.Location = New System.Drawing.Point(136, 16)
        Me._Label1_23.Name = "_Label1_23"
        Me._Label1_23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_23.Size = New System.Drawing.Size(65, 17)
        Me._Label1_23.TabIndex = 202
        Me._Label1_23.Text = "買数量"
        Me._Label1_23.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me._Label1_24.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_24.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_24.ForeColor = System.Drawing.Color.Blue
        Me.Label1.SetIndex(Me._Label1_24, CType(NTP_ORG_TIMESTAMP, Short))
        Me._Label1_24.Location = New System.Drawing.Point(72, 16)
        Me._Label1_24.Name = "_Label1_24"
        Me._Label1_24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_24.Size = New System.Drawing.Size(65, 17)
        Me._Label1_24.TabIndex = 201
        Me._Label1_24.Text = "値段"
        Me._Label1_24.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me._Label1_25.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_25.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_25.ForeColor = System.Drawing.Color.Blue
        Me.Label1.SetIndex(Me._Label1_25, CType(25, Short))
        Me._Label1_25.Location = New System.Drawing.Point(8, 16)
        Me._Label1_25.Name = "_Label1_25"
        Me._Label1_25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_25.Size = New System.Drawing.Size(65, 17)
        Me._Label1_25.TabIndex = 200
        Me._Label1_25.Text = "売数量"
        Me._Label1_25.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Frame24.BackColor = System.Drawing.SystemColors.Control
        Me.Frame24.Controls.Add(Me.orderValue2_Text)
        Me.Frame24.Controls.Add(Me.orderWaitValue2_Label)
        Me.Frame24.Controls.Add(Me.stockValue2_Label)
        Me.Frame24.Controls.Add(Me.stockorderWaitValue2_Label)
        Me.Frame24.Controls.Add(Me._Label1_29)
        Me.Frame24.Controls.Add(Me._Label1_28)
        Me.Frame24.Controls.Add(Me.tangen2_Label)
        Me.Frame24.ForeColor = System.Drawing.Color.Blue
        Me.Frame24.Location = New System.Drawing.Point(8, 200)
        Me.Frame24.Name = "Frame24"
        Me.Frame24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame24.Size = New System.Drawing.Size(241, 65)
        Me.Frame24.TabIndex = 153
        Me.Frame24.TabStop = False
        Me.Frame24.Text = "数量"
        Me.orderValue2_Text.AcceptsReturn = True
        Me.orderValue2_Text.BackColor = System.Drawing.SystemColors.Window
        Me.orderValue2_Text.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.orderValue2_Text.ForeColor = System.Drawing.SystemColors.WindowText
        Me.orderValue2_Text.Location = New System.Drawing.Point(8, 16)
        Me.orderValue2_Text.MaxLength = 0
        Me.orderValue2_Text.Name = "orderValue2_Text"
        Me.orderValue2_Text.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.orderValue2_Text.Size = New System.Drawing.Size(73, 19)
        Me.orderValue2_Text.TabIndex = 154
        Me.orderValue2_Text.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.orderWaitValue2_Label.BackColor = System.Drawing.SystemColors.Control
        Me.orderWaitValue2_Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.orderWaitValue2_Label.ForeColor = System.Drawing.Color.Blue
        Me.orderWaitValue2_Label.Location = New System.Drawing.Point(176, NTP_TRANS_TIMESTAMP)
        Me.orderWaitValue2_Label.Name = "orderWaitValue2_Label"
        Me.orderWaitValue2_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.orderWaitValue2_Label.Size = New System.Drawing.Size(57, 17)
        Me.orderWaitValue2_Label.TabIndex = 168
        Me.orderWaitValue2_Label.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.stockValue2_Label.BackColor = System.Drawing.SystemColors.Control
        Me.stockValue2_Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.stockValue2_Label.ForeColor = System.Drawing.Color.Blue
        Me.stockValue2_Label.Location = New System.Drawing.Point(112, NTP_TRANS_TIMESTAMP)
        Me.stockValue2_Label.Name = "stockValue2_Label"
        Me.stockValue2_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.stockValue2_Label.Size = New System.Drawing.Size(65, 17)
        Me.stockValue2_Label.TabIndex = 167
        Me.stockValue2_Label.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.stockorderWaitValue2_Label.BackColor = System.Drawing.SystemColors.Control
        Me.stockorderWaitValue2_Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.stockorderWaitValue2_Label.ForeColor = System.Drawing.Color.Blue
        Me.stockorderWaitValue2_Label.Location = New System.Drawing.Point(8, NTP_TRANS_TIMESTAMP)
        Me.stockorderWaitValue2_Label.Name = "stockorderWaitValue2_Label"
        Me.stockorderWaitValue2_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.stockorderWaitValue2_Label.Size = New System.Drawing.Size(105, 17)
        Me.stockorderWaitValue2_Label.TabIndex = 166
        Me.stockorderWaitValue2_Label.Text = "保有，執行中株数："
        Me._Label1_29.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_29.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_29.ForeColor = System.Drawing.Color.Blue
        Me.Label1.SetIndex(Me._Label1_29, CType(29, Short))
        Me._Label1_29.Location = New System.Drawing.Point(88, 16)
        Me._Label1_29.Name = "_Label1_29"
        Me._Label1_29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_29.Size = New System.Drawing.Size(25, 17)
        Me._Label1_29.TabIndex = 157
        Me._Label1_29.Text = "株"
        Me._Label1_28.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_28.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_28.ForeColor = System.Drawing.Color.Blue
        Me.Label1.SetIndex(Me._Label1_28, CType(28, Short))
        Me._Label1_28.Location = New System.Drawing.Point(112, 16)
        Me._Label1_28.Name = "_Label1_28"
        Me._Label1_28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_28.Size = New System.Drawing.Size(65, 17)
        Me._Label1_28.TabIndex = 156
        Me._Label1_28.Text = "単元株数："
        Me._Label1_28.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.tangen2_Label.BackColor = System.Drawing.SystemColors.Control
        Me.tangen2_Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.tangen2_Label.ForeColor = System.Drawing.Color.Blue
        Me.tangen2_Label.Location = New System.Drawing.Point(176, 16)
        Me.tangen2_Label.Name = "tangen2_Label"
        Me.tangen2_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tangen2_Label.Size = New System.Drawing.Size(57, 17)
        Me.tangen2_Label.TabIndex = 155
        Me.tangen2_Label.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Frame23.BackColor = System.Drawing.SystemColors.Control
        Me.Frame23.Controls.Add(Me.wmarketOrderPrice2_Text)
        Me.Frame23.Controls.Add(Me.refresh2_Command)
        Me.Frame23.Controls.Add(Me.dde2_Command)
        Me.Frame23.Controls.Add(Me._marketOrderKbn2_Option_0)
        Me.Frame23.Controls.Add(Me._marketOrderKbn2_Option_1)
        Me.Frame23.Controls.Add(Me.marketOrderPrice2_Text)
        Me.Frame23.Controls.Add(Me._Label1_27)
        Me.Frame23.Controls.Add(Me.nehaba2_Label)
        Me.Frame23.Controls.Add(Me._Label1_26)
        Me.Frame23.ForeColor = System.Drawing.Color.Blue
        Me.Frame23.Location = New System.Drawing.Point(8, 320)
        Me.Frame23.Name = "Frame23"
        Me.Frame23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame23.Size = New System.Drawing.Size(241, 134)
        Me.Frame23.TabIndex = 146
        Me.Frame23.TabStop = False
        Me.Frame23.Text = "価格"
        Me.wmarketOrderPrice2_Text.AcceptsReturn = True
        Me.wmarketOrderPrice2_Text.BackColor = System.Drawing.SystemColors.Window
        Me.wmarketOrderPrice2_Text.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.wmarketOrderPrice2_Text.ForeColor = System.Drawing.SystemColors.WindowText
        Me.wmarketOrderPrice2_Text.Location = New System.Drawing.Point(71, 41)
        Me.wmarketOrderPrice2_Text.MaxLength = 0
        Me.wmarketOrderPrice2_Text.Name = "wmarketOrderPrice2_Text"
        Me.wmarketOrderPrice2_Text.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.wmarketOrderPrice2_Text.Size = New System.Drawing.Size(76, 19)
        Me.wmarketOrderPrice2_Text.TabIndex = 242
        Me.wmarketOrderPrice2_Text.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.wmarketOrderPrice2_Text.Visible = False
        Me.refresh2_Command.BackColor = System.Drawing.SystemColors.Control
        Me.refresh2_Command.Cursor = System.Windows.Forms.Cursors.Default
        Me.refresh2_Command.ForeColor = System.Drawing.Color.Blue
        Me.refresh2_Command.Location = New System.Drawing.Point(178, 47)
        Me.refresh2_Command.Name = "refresh2_Command"
        Me.refresh2_Command.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.refresh2_Command.Size = New System.Drawing.Size(57, 25)
        Me.refresh2_Command.TabIndex = 241
        Me.refresh2_Command.Text = "更新"
        Me.refresh2_Command.UseVisualStyleBackColor = False
        Me.dde2_Command.BackColor = System.Drawing.SystemColors.Control
        Me.dde2_Command.Cursor = System.Windows.Forms.Cursors.Default
        Me.dde2_Command.Enabled = False
        Me.dde2_Command.ForeColor = System.Drawing.Color.Blue
        Me.dde2_Command.Location = New System.Drawing.Point(178, 16)
        Me.dde2_Command.Name = "dde2_Command"
        Me.dde2_Command.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.dde2_Command.Size = New System.Drawing.Size(57, 25)
        Me.dde2_Command.TabIndex = 240
        Me.dde2_Command.Text = "ＤＤＥ"
        Me.dde2_Command.UseVisualStyleBackColor = False
        Me._marketOrderKbn2_Option_0.BackColor = System.Drawing.SystemColors.Control
        Me._marketOrderKbn2_Option_0.Checked = True
        Me._marketOrderKbn2_Option_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._marketOrderKbn2_Option_0.ForeColor = System.Drawing.Color.Blue
        Me.marketOrderKbn2_Option.SetIndex(Me._marketOrderKbn2_Option_0, CType(0, Short))
        Me._marketOrderKbn2_Option_0.Location = New System.Drawing.Point(8, 16)
        Me._marketOrderKbn2_Option_0.Name = "_marketOrderKbn2_Option_0"
        Me._marketOrderKbn2_Option_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._marketOrderKbn2_Option_0.Size = New System.Drawing.Size(65, 17)
        Me._marketOrderKbn2_Option_0.TabIndex = 149
        Me._marketOrderKbn2_Option_0.TabStop = True
        Me._marketOrderKbn2_Option_0.Text = "指し値"
        Me._marketOrderKbn2_Option_0.UseVisualStyleBackColor = False
        Me._marketOrderKbn2_Option_1.BackColor = System.Drawing.SystemColors.Control
        Me._marketOrderKbn2_Option_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._marketOrderKbn2_Option_1.ForeColor = System.Drawing.Color.Blue
        Me.marketOrderKbn2_Option.SetIndex(Me._marketOrderKbn2_Option_1, CType(1, Short))
        Me._marketOrderKbn2_Option_1.Location = New System.Drawing.Point(8, 42)
        Me._marketOrderKbn2_Option_1.Name = "_marketOrderKbn2_Option_1"
        Me._marketOrderKbn2_Option_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._marketOrderKbn2_Option_1.Size = New System.Drawing.Size(57, 17)
        Me._marketOrderKbn2_Option_1.TabIndex = 148
        Me._marketOrderKbn2_Option_1.TabStop = True
        Me._marketOrderKbn2_Option_1.Text = "成行"
        Me._marketOrderKbn2_Option_1.UseVisualStyleBackColor = False
        Me.marketOrderPrice2_Text.AcceptsReturn = True
        Me.marketOrderPrice2_Text.BackColor = System.Drawing.SystemColors.Window
        Me.marketOrderPrice2_Text.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.marketOrderPrice2_Text.ForeColor = System.Drawing.SystemColors.WindowText
        Me.marketOrderPrice2_Text.Location = New System.Drawing.Point(71, 16)
        Me.marketOrderPrice2_Text.MaxLength = 0
        Me.marketOrderPrice2_Text.Name = "marketOrderPrice2_Text"
        Me.marketOrderPrice2_Text.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.marketOrderPrice2_Text.Size = New System.Drawing.Size(76, 19)
        Me.marketOrderPrice2_Text.TabIndex = 147
        Me.marketOrderPrice2_Text.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._Label1_27.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_27.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_27.ForeColor = System.Drawing.Color.Blue
        Me.Label1.SetIndex(Me._Label1_27, CType(27, Short))
        Me._Label1_27.Location = New System.Drawing.Point(8, 86)
        Me._Label1_27.Name = "_Label1_27"
        Me._Label1_27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_27.Size = New System.Drawing.Size(65, 17)
        Me._Label1_27.TabIndex = 152
        Me._Label1_27.Text = "値幅制限："
        Me.nehaba2_Label.BackColor = System.Drawing.SystemColors.Control
        Me.nehaba2_Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.nehaba2_Label.ForeColor = System.Drawing.Color.Blue
        Me.nehaba2_Label.Location = New System.Drawing.Point(74, 86)
        Me.nehaba2_Label.Name = "nehaba2_Label"
        Me.nehaba2_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.nehaba2_Label.Size = New System.Drawing.Size(148, 17)
        Me.nehaba2_Label.TabIndex = 151
        Me._Label1_26.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_26.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_26.ForeColor = System.Drawing.Color.Blue
        Me.Label1.SetIndex(Me._Label1_26, CType(26, Short))
        Me._Label1_26.Location = New System.Drawing.Point(147, 18)
        Me._Label1_26.Name = "_Label1_26"
        Me._Label1_26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_26.Size = New System.Drawing.Size(25, 17)
        Me._Label1_26.TabIndex = 150
        Me._Label1_26.Text = "円"
        Me.Frame22.BackColor = System.Drawing.SystemColors.Control
        Me.Frame22.Controls.Add(Me.OderDay2_Combo)
        Me.Frame22.Controls.Add(Me.OderDay2_Label)
        Me.Frame22.Controls.Add(Me.tradeType2_Label)
        Me.Frame22.ForeColor = System.Drawing.Color.Blue
        Me.Frame22.Location = New System.Drawing.Point(8, 104)
        Me.Frame22.Name = "Frame22"
        Me.Frame22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame22.Size = New System.Drawing.Size(241, 41)
        Me.Frame22.TabIndex = 145
        Me.Frame22.TabStop = False
        Me.Frame22.Text = "売買"
        Me.OderDay2_Combo.BackColor = System.Drawing.SystemColors.Window
        Me.OderDay2_Combo.Cursor = System.Windows.Forms.Cursors.Default
        Me.OderDay2_Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OderDay2_Combo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OderDay2_Combo.Location = New System.Drawing.Point(128, 13)
        Me.OderDay2_Combo.Name = "OderDay2_Combo"
        Me.OderDay2_Combo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OderDay2_Combo.Size = New System.Drawing.Size(97, 20)
        Me.OderDay2_Combo.TabIndex = 205
        Me.OderDay2_Label.BackColor = System.Drawing.SystemColors.Control
        Me.OderDay2_Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.OderDay2_Label.ForeColor = System.Drawing.Color.Blue
        Me.OderDay2_Label.Location = New System.Drawing.Point(88, 16)
        Me.OderDay2_Label.Name = "OderDay2_Label"
        Me.OderDay2_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OderDay2_Label.Size = New System.Drawing.Size(136, 17)
        Me.OderDay2_Label.TabIndex = 204
        Me.OderDay2_Label.Text = "建日："
        Me.tradeType2_Label.BackColor = System.Drawing.SystemColors.Control
        Me.tradeType2_Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.tradeType2_Label.ForeColor = System.Drawing.Color.Blue
        Me.tradeType2_Label.Location = New System.Drawing.Point(8, 16)
        Me.tradeType2_Label.Name = "tradeType2_Label"
        Me.tradeType2_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tradeType2_Label.Size = New System.Drawing.Size(81, 17)
        Me.tradeType2_Label.TabIndex = 203
        Me.Frame21.BackColor = System.Drawing.SystemColors.Control
        Me.Frame21.Controls.Add(Me._mgnMaturityCd2_Option_0)
        Me.Frame21.Controls.Add(Me._mgnMaturityCd2_Option_1)
        Me.Frame21.ForeColor = System.Drawing.Color.Blue
        Me.Frame21.Location = New System.Drawing.Point(8, 152)
        Me.Frame21.Name = "Frame21"
        Me.Frame21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame21.Size = New System.Drawing.Size(241, 41)
        Me.Frame21.TabIndex = 142
        Me.Frame21.TabStop = False
        Me.Frame21.Text = "信用区分（弁済期限）"
        Me._mgnMaturityCd2_Option_0.BackColor = System.Drawing.SystemColors.Control
        Me._mgnMaturityCd2_Option_0.Checked = True
        Me._mgnMaturityCd2_Option_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._mgnMaturityCd2_Option_0.Enabled = False
        Me._mgnMaturityCd2_Option_0.ForeColor = System.Drawing.Color.Blue
        Me.mgnMaturityCd2_Option.SetIndex(Me._mgnMaturityCd2_Option_0, CType(0, Short))
        Me._mgnMaturityCd2_Option_0.Location = New System.Drawing.Point(8, 16)
        Me._mgnMaturityCd2_Option_0.Name = "_mgnMaturityCd2_Option_0"
        Me._mgnMaturityCd2_Option_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._mgnMaturityCd2_Option_0.Size = New System.Drawing.Size(105, 17)
        Me._mgnMaturityCd2_Option_0.TabIndex = 144
        Me._mgnMaturityCd2_Option_0.TabStop = True
        Me._mgnMaturityCd2_Option_0.Text = "制度（６ヶ月）"
        Me._mgnMaturityCd2_Option_0.UseVisualStyleBackColor = False
        Me._mgnMaturityCd2_Option_1.BackColor = System.Drawing.SystemColors.Control
        Me._mgnMaturityCd2_Option_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._mgnMaturityCd2_Option_1.Enabled = False
        Me._mgnMaturityCd2_Option_1.ForeColor = System.Drawing.Color.Blue
        Me.mgnMaturityCd2_Option.SetIndex(Me._mgnMaturityCd2_Option_1, CType(1, Short))
        Me._mgnMaturityCd2_Option_1.Location = New System.Drawing.Point(120, 16)
        Me._mgnMaturityCd2_Option_1.Name = "_mgnMaturityCd2_Option_1"
        Me._mgnMaturityCd2_Option_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._mgnMaturityCd2_Option_1.Size = New System.Drawing.Size(105, 17)
        Me._mgnMaturityCd2_Option_1.TabIndex = 143
        Me._mgnMaturityCd2_Option_1.TabStop = True
        Me._mgnMaturityCd2_Option_1.Text = "一般（３年）"
        Me._mgnMaturityCd2_Option_1.UseVisualStyleBackColor = False
        Me.Frame20.BackColor = System.Drawing.SystemColors.Control
        Me.Frame20.Controls.Add(Me.execCondCd2_Combo)
        Me.Frame20.ForeColor = System.Drawing.Color.Blue
        Me.Frame20.Location = New System.Drawing.Point(8, 272)
        Me.Frame20.Name = "Frame20"
        Me.Frame20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame20.Size = New System.Drawing.Size(97, 41)
        Me.Frame20.TabIndex = 140
        Me.Frame20.TabStop = False
        Me.Frame20.Text = "執行条件"
        Me.execCondCd2_Combo.BackColor = System.Drawing.SystemColors.Window
        Me.execCondCd2_Combo.Cursor = System.Windows.Forms.Cursors.Default
        Me.execCondCd2_Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.execCondCd2_Combo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.execCondCd2_Combo.Items.AddRange(New Object() {"本日中", "今週中", "寄付", "引け", "不成"})
        Me.execCondCd2_Combo.Location = New System.Drawing.Point(8, 16)
        Me.execCondCd2_Combo.Name = "execCondCd2_Combo"
        Me.execCondCd2_Combo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.execCondCd2_Combo.Size = New System.Drawing.Size(81, 20)
        Me.execCondCd2_Combo.TabIndex = 141
        Me.Frame19.BackColor = System.Drawing.SystemColors.Control
        Me.Frame19.Controls.Add(Me._accountCd2_Option_0)
        Me.Frame19.Controls.Add(Me._accountCd2_Option_1)
        Me.Frame19.ForeColor = System.Drawing.Color.Blue
        Me.Frame19.Location = New System.Drawing.Point(112, 272)
        Me.Frame19.Name = "Frame19"
        Me.Frame19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame19.Size = New System.Drawing.Size(137, 41)
        Me.Frame19.TabIndex = 137
        Me.Frame19.TabStop = False
        Me.Frame19.Text = "口座"
        Me._accountCd2_Option_0.BackColor = System.Drawing.SystemColors.Control
        Me._accountCd2_Option_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._accountCd2_Option_0.ForeColor = System.Drawing.Color.Blue
        Me.accountCd2_Option.SetIndex(Me._accountCd2_Option_0, CType(0, Short))
        Me._accountCd2_Option_0.Location = New System.Drawing.Point(8, 16)
        Me._accountCd2_Option_0.Name = "_accountCd2_Option_0"
        Me._accountCd2_Option_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._accountCd2_Option_0.Size = New System.Drawing.Size(57, 19)
        Me._accountCd2_Option_0.TabIndex = 139
        Me._accountCd2_Option_0.TabStop = True
        Me._accountCd2_Option_0.Text = "一般"
        Me._accountCd2_Option_0.UseVisualStyleBackColor = False
        Me._accountCd2_Option_1.BackColor = System.Drawing.SystemColors.Control
        Me._accountCd2_Option_1.Checked = True
        Me._accountCd2_Option_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._accountCd2_Option_1.ForeColor = System.Drawing.Color.Blue
        Me.accountCd2_Option.SetIndex(Me._accountCd2_Option_1, CType(1, Short))
        Me._accountCd2_Option_1.Location = New System.Drawing.Point(72, 16)
        Me._accountCd2_Option_1.Name = "_accountCd2_Option_1"
        Me._accountCd2_Option_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._accountCd2_Option_1.Size = New System.Drawing.Size(57, 19)
        Me._accountCd2_Option_1.TabIndex = 138
        Me._accountCd2_Option_1.TabStop = True
        Me._accountCd2_Option_1.Text = "特定"
        Me._accountCd2_Option_1.UseVisualStyleBackColor = False
        Me._kakaku2_Text_0.AcceptsReturn = True
        Me._kakaku2_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._kakaku2_Text_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._kakaku2_Text_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.kakaku2_Text.SetIndex(Me._kakaku2_Text_0, CType(0, Short))
        Me._kakaku2_Text_0.Location = New System.Drawing.Point(8, 80)
        Me._kakaku2_Text_0.MaxLength = 0
        Me._kakaku2_Text_0.Name = "_kakaku2_Text_0"
        Me._kakaku2_Text_0.ReadOnly = True
        Me._kakaku2_Text_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._kakaku2_Text_0.Size = New System.Drawing.Size(65, 19)
        Me._kakaku2_Text_0.TabIndex = 136
        Me._kakaku2_Text_0.TabStop = False
        Me._kakaku2_Text_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._kakaku2_Text_1.AcceptsReturn = True
        Me._kakaku2_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._kakaku2_Text_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._kakaku2_Text_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.kakaku2_Text.SetIndex(Me._kakaku2_Text_1, CType(1, Short))
        Me._kakaku2_Text_1.Location = New System.Drawing.Point(80, 80)
        Me._kakaku2_Text_1.MaxLength = 0
        Me._kakaku2_Text_1.Name = "_kakaku2_Text_1"
        Me._kakaku2_Text_1.ReadOnly = True
        Me._kakaku2_Text_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._kakaku2_Text_1.Size = New System.Drawing.Size(65, 19)
        Me._kakaku2_Text_1.TabIndex = 135
        Me._kakaku2_Text_1.TabStop = False
        Me._kakaku2_Text_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._kakaku2_Text_2.AcceptsReturn = True
        Me._kakaku2_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._kakaku2_Text_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._kakaku2_Text_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.kakaku2_Text.SetIndex(Me._kakaku2_Text_2, CType(2, Short))
        Me._kakaku2_Text_2.Location = New System.Drawing.Point(152, 80)
        Me._kakaku2_Text_2.MaxLength = 0
        Me._kakaku2_Text_2.Name = "_kakaku2_Text_2"
        Me._kakaku2_Text_2.ReadOnly = True
        Me._kakaku2_Text_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._kakaku2_Text_2.Size = New System.Drawing.Size(65, 19)
        Me._kakaku2_Text_2.TabIndex = 134
        Me._kakaku2_Text_2.TabStop = False
        Me._kakaku2_Text_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._kakaku2_Text_3.AcceptsReturn = True
        Me._kakaku2_Text_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._kakaku2_Text_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._kakaku2_Text_3.ForeColor = System.Drawing.Color.Red
        Me.kakaku2_Text.SetIndex(Me._kakaku2_Text_3, CType(3, Short))
        Me._kakaku2_Text_3.Location = New System.Drawing.Point(224, 80)
        Me._kakaku2_Text_3.MaxLength = 0
        Me._kakaku2_Text_3.Name = "_kakaku2_Text_3"
        Me._kakaku2_Text_3.ReadOnly = True
        Me._kakaku2_Text_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._kakaku2_Text_3.Size = New System.Drawing.Size(65, 19)
        Me._kakaku2_Text_3.TabIndex = 133
        Me._kakaku2_Text_3.TabStop = False
        Me._kakaku2_Text_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._kakaku2_Text_4.AcceptsReturn = True
        Me._kakaku2_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._kakaku2_Text_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._kakaku2_Text_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.kakaku2_Text.SetIndex(Me._kakaku2_Text_4, CType(4, Short))
        Me._kakaku2_Text_4.Location = New System.Drawing.Point(296, 80)
        Me._kakaku2_Text_4.MaxLength = 0
        Me._kakaku2_Text_4.Name = "_kakaku2_Text_4"
        Me._kakaku2_Text_4.ReadOnly = True
        Me._kakaku2_Text_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._kakaku2_Text_4.Size = New System.Drawing.Size(65, 19)
        Me._kakaku2_Text_4.TabIndex = 132
        Me._kakaku2_Text_4.TabStop = False
        Me._kakaku2_Text_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._kakaku2_Text_5.AcceptsReturn = True
        Me._kakaku2_Text_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._kakaku2_Text_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._kakaku2_Text_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.kakaku2_Text.SetIndex(Me._kakaku2_Text_5, CType(5, Short))
        Me._kakaku2_Text_5.Location = New System.Drawing.Point(368, 80)
        Me._kakaku2_Text_5.MaxLength = 0
        Me._kakaku2_Text_5.Name = "_kakaku2_Text_5"
        Me._kakaku2_Text_5.ReadOnly = True
        Me._kakaku2_Text_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._kakaku2_Text_5.Size = New System.Drawing.Size(97, 19)
        Me._kakaku2_Text_5.TabIndex = 131
        Me._kakaku2_Text_5.TabStop = False
        Me._kakaku2_Text_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.meigara_code2.BackColor = System.Drawing.SystemColors.Control
        Me.meigara_code2.Cursor = System.Windows.Forms.Cursors.Default
        Me.meigara_code2.ForeColor = System.Drawing.Color.Blue
        Me.meigara_code2.Location = New System.Drawing.Point(8, NTP_ORG_TIMESTAMP)
        Me.meigara_code2.Name = "meigara_code2"
        Me.meigara_code2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.meigara_code2.Size = New System.Drawing.Size(33, 17)
        Me.meigara_code2.TabIndex = 165
        Me.meigaramei2.BackColor = System.Drawing.SystemColors.Control
        Me.meigaramei2.Cursor = System.Windows.Forms.Cursors.Default
        Me.meigaramei2.ForeColor = System.Drawing.Color.Blue
        Me.meigaramei2.Location = New System.Drawing.Point(48, NTP_ORG_TIMESTAMP)
        Me.meigaramei2.Name = "meigaramei2"
        Me.meigaramei2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.meigaramei2.Size = New System.Drawing.Size(145, 17)
        Me.meigaramei2.TabIndex = 164
        Me.meigaramei2.Text = "日立製作所"
        Me._Label1_35.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_35.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_35.ForeColor = System.Drawing.Color.Blue
        Me.Label1.SetIndex(Me._Label1_35, CType(35, Short))
        Me._Label1_35.Location = New System.Drawing.Point(8, 64)
        Me._Label1_35.Name = "_Label1_35"
        Me._Label1_35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_35.Size = New System.Drawing.Size(65, 17)
        Me._Label1_35.TabIndex = 163
        Me._Label1_35.Text = "始値"
        Me._Label1_35.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me._Label1_34.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_34.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_34.ForeColor = System.Drawing.Color.Blue
        Me.Label1.SetIndex(Me._Label1_34, CType(34, Short))
        Me._Label1_34.Location = New System.Drawing.Point(80, 64)
        Me._Label1_34.Name = "_Label1_34"
        Me._Label1_34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_34.Size = New System.Drawing.Size(65, 17)
        Me._Label1_34.TabIndex = 162
        Me._Label1_34.Text = "高値"
        Me._Label1_34.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me._Label1_33.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_33.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_33.ForeColor = System.Drawing.Color.Blue
        Me.Label1.SetIndex(Me._Label1_33, CType(33, Short))
        Me._Label1_33.Location = New System.Drawing.Point(152, 64)
        Me._Label1_33.Name = "_Label1_33"
        Me._Label1_33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_33.Size = New System.Drawing.Size(65, 17)
        Me._Label1_33.TabIndex = 161
        Me._Label1_33.Text = "安値"
        Me._Label1_33.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me._Label1_32.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_32.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_32.ForeColor = System.Drawing.Color.Blue
        Me.Label1.SetIndex(Me._Label1_32, CType(NTP_RECV_TIMESTAMP, Short))
        Me._Label1_32.Location = New System.Drawing.Point(224, 64)
        Me._Label1_32.Name = "_Label1_32"
        Me._Label1_32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_32.Size = New System.Drawing.Size(65, 17)
        Me._Label1_32.TabIndex = 160
        Me._Label1_32.Text = "現在値"
        Me._Label1_32.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me._Label1_31.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_31.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_31.ForeColor = System.Drawing.Color.Blue
        Me.Label1.SetIndex(Me._Label1_31, CType(31, Short))
        Me._Label1_31.Location = New System.Drawing.Point(296, 64)
        Me._Label1_31.Name = "_Label1_31"
        Me._Label1_31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_31.Size = New System.Drawing.Size(65, 17)
        Me._Label1_31.TabIndex = 159
        Me._Label1_31.Text = "前日比"
        Me._Label1_31.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me._Label1_30.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_30.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_30.ForeColor = System.Drawing.Color.Blue
        Me.Label1.SetIndex(Me._Label1_30, CType(30, Short))
        Me._Label1_30.Location = New System.Drawing.Point(368, 64)
        Me._Label1_30.Name = "_Label1_30"
        Me._Label1_30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_30.Size = New System.Drawing.Size(97, 17)
        Me._Label1_30.TabIndex = 158
        Me._Label1_30.Text = "出来高"
        Me._Label1_30.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.positionlist_Frame.BackColor = System.Drawing.SystemColors.Control
        Me.positionlist_Frame.Controls.Add(Me.VScroll2)
        Me.positionlist_Frame.Controls.Add(Me.MSFlexGrid2)
        Me.positionlist_Frame.ForeColor = System.Drawing.Color.Blue
        Me.positionlist_Frame.Location = New System.Drawing.Point(16, 87)
        Me.positionlist_Frame.Name = "positionlist_Frame"
        Me.positionlist_Frame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.positionlist_Frame.Size = New System.Drawing.Size(473, 460)
        Me.positionlist_Frame.TabIndex = 125
        Me.positionlist_Frame.TabStop = False
        Me.positionlist_Frame.Text = "返済注文"
        Me.VScroll2.Cursor = System.Windows.Forms.Cursors.Default
        Me.VScroll2.LargeChange = 1
        Me.VScroll2.Location = New System.Drawing.Point(448, 16)
        Me.VScroll2.Maximum = 32767
        Me.VScroll2.Name = "VScroll2"
        Me.VScroll2.Size = New System.Drawing.Size(17, 432)
        Me.VScroll2.TabIndex = 126
        Me.VScroll2.TabStop = True
        Me.MSFlexGrid2.Location = New System.Drawing.Point(8, 16)
        Me.MSFlexGrid2.Name = "MSFlexGrid2"
        Me.MSFlexGrid2.OcxState = CType(resources.GetObject("MSFlexGrid2.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MSFlexGrid2.Size = New System.Drawing.Size(441, 432)
        Me.MSFlexGrid2.TabIndex = 127
        Me._SSTab1_TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me._SSTab1_TabPage2.Controls.Add(Me.Frame13)
        Me._SSTab1_TabPage2.Controls.Add(Me.Frame14)
        Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
        Me._SSTab1_TabPage2.Size = New System.Drawing.Size(505, 581)
        Me._SSTab1_TabPage2.TabIndex = 2
        Me._SSTab1_TabPage2.Text = "注文照会・取消"
        Me.Frame13.BackColor = System.Drawing.SystemColors.Control
        Me.Frame13.Controls.Add(Me.Sort34_Combo)
        Me.Frame13.Controls.Add(Me.Deal34_Combo)
        Me.Frame13.Controls.Add(Me.Ft_Check)
        Me.Frame13.Controls.Add(Me.Status3_Combo)
        Me.Frame13.Controls.Add(Me.Deal3_Combo)
        Me.Frame13.Controls.Add(Me.meigara_search_code3_Text)
        Me.Frame13.Controls.Add(Me.Sort3_Combo)
        Me.Frame13.Controls.Add(Me.Period3_Combo)
        Me.Frame13.Controls.Add(Me.search3_Command)
        Me.Frame13.Controls.Add(Me.accountCd3_Combo)
        Me.Frame13.Controls.Add(Me._Label1_36)
        Me.Frame13.Controls.Add(Me._Label1_18)
        Me.Frame13.Controls.Add(Me._Label1_19)
        Me.Frame13.Controls.Add(Me._Label1_17)
        Me.Frame13.Controls.Add(Me._Label1_16)
        Me.Frame13.Controls.Add(Me._Label1_15)
        Me.Frame13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame13.Location = New System.Drawing.Point(16, 17)
        Me.Frame13.Name = "Frame13"
        Me.Frame13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame13.Size = New System.Drawing.Size(473, 97)
        Me.Frame13.TabIndex = 93
        Me.Frame13.TabStop = False
        Me.Frame13.Text = "対象銘柄検索"
        Me.Sort34_Combo.BackColor = System.Drawing.SystemColors.Window
        Me.Sort34_Combo.Cursor = System.Windows.Forms.Cursors.Default
        Me.Sort34_Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Sort34_Combo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Sort34_Combo.Items.AddRange(New Object() {"状態更新順", "状態順", "注文日時順", "売買毎", "銘柄順", "有効期限の早い順", "市場順"})
        Me.Sort34_Combo.Location = New System.Drawing.Point(208, 64)
        Me.Sort34_Combo.Name = "Sort34_Combo"
        Me.Sort34_Combo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sort34_Combo.Size = New System.Drawing.Size(113, 20)
        Me.Sort34_Combo.TabIndex = 245
        Me.Deal34_Combo.BackColor = System.Drawing.SystemColors.Window
        Me.Deal34_Combo.Cursor = System.Windows.Forms.Cursors.Default
        Me.Deal34_Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Deal34_Combo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Deal34_Combo.Items.AddRange(New Object() {"現物取引", "信用取引"})
        Me.Deal34_Combo.Location = New System.Drawing.Point(208, NTP_RECV_TIMESTAMP)
        Me.Deal34_Combo.Name = "Deal34_Combo"
        Me.Deal34_Combo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Deal34_Combo.Size = New System.Drawing.Size(113, 20)
        Me.Deal34_Combo.TabIndex = 244
        Me.Ft_Check.BackColor = System.Drawing.SystemColors.Control
        Me.Ft_Check.Cursor = System.Windows.Forms.Cursors.Default
        Me.Ft_Check.Enabled = False
        Me.Ft_Check.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Ft_Check.Location = New System.Drawing.Point(328, 64)
        Me.Ft_Check.Name = "Ft_Check"
        Me.Ft_Check.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Ft_Check.Size = New System.Drawing.Size(73, 17)
        Me.Ft_Check.TabIndex = 243
        Me.Ft_Check.Text = "先物情報"
        Me.Ft_Check.UseVisualStyleBackColor = False
        Me.Status3_Combo.BackColor = System.Drawing.SystemColors.Window
        Me.Status3_Combo.Cursor = System.Windows.Forms.Cursors.Default
        Me.Status3_Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Status3_Combo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Status3_Combo.Items.AddRange(New Object() {"全状態", "有効注文", "無効注文", "約定済注文", "取消可能注文"})
        Me.Status3_Combo.Location = New System.Drawing.Point(208, NTP_RECV_TIMESTAMP)
        Me.Status3_Combo.Name = "Status3_Combo"
        Me.Status3_Combo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Status3_Combo.Size = New System.Drawing.Size(113, 20)
        Me.Status3_Combo.TabIndex = 219
        Me.Deal3_Combo.BackColor = System.Drawing.SystemColors.Window
        Me.Deal3_Combo.Cursor = System.Windows.Forms.Cursors.Default
        Me.Deal3_Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Deal3_Combo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Deal3_Combo.Items.AddRange(New Object() {"現物買い", "現物売り", "信用新規", "信用返済", "現引き", "現渡し", "全現物取引", "全信用取引"})
        Me.Deal3_Combo.Location = New System.Drawing.Point(208, NTP_RECV_TIMESTAMP)
        Me.Deal3_Combo.Name = "Deal3_Combo"
        Me.Deal3_Combo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Deal3_Combo.Size = New System.Drawing.Size(113, 20)
        Me.Deal3_Combo.TabIndex = 113
        Me.meigara_search_code3_Text.AcceptsReturn = True
        Me.meigara_search_code3_Text.BackColor = System.Drawing.SystemColors.Window
        Me.meigara_search_code3_Text.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.meigara_search_code3_Text.ForeColor = System.Drawing.SystemColors.WindowText
        Me.meigara_search_code3_Text.Location = New System.Drawing.Point(400, NTP_RECV_TIMESTAMP)
        Me.meigara_search_code3_Text.MaxLength = 0
        Me.meigara_search_code3_Text.Name = "meigara_search_code3_Text"
        Me.meigara_search_code3_Text.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.meigara_search_code3_Text.Size = New System.Drawing.Size(65, 19)
        Me.meigara_search_code3_Text.TabIndex = 103
        Me.Sort3_Combo.BackColor = System.Drawing.SystemColors.Window
        Me.Sort3_Combo.Cursor = System.Windows.Forms.Cursors.Default
        Me.Sort3_Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Sort3_Combo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Sort3_Combo.Items.AddRange(New Object() {"注文日時（降順）", "注文日時（昇順）"})
        Me.Sort3_Combo.Location = New System.Drawing.Point(208, 64)
        Me.Sort3_Combo.Name = "Sort3_Combo"
        Me.Sort3_Combo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sort3_Combo.Size = New System.Drawing.Size(113, 20)
        Me.Sort3_Combo.TabIndex = 101
        Me.Period3_Combo.BackColor = System.Drawing.SystemColors.Window
        Me.Period3_Combo.Cursor = System.Windows.Forms.Cursors.Default
        Me.Period3_Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Period3_Combo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Period3_Combo.Items.AddRange(New Object() {"当日", "１ヶ月", "３ヶ月", "６ヶ月", "１年"})
        Me.Period3_Combo.Location = New System.Drawing.Point(64, 64)
        Me.Period3_Combo.Name = "Period3_Combo"
        Me.Period3_Combo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Period3_Combo.Size = New System.Drawing.Size(73, 20)
        Me.Period3_Combo.TabIndex = 100
        Me.search3_Command.BackColor = System.Drawing.SystemColors.Control
        Me.search3_Command.Cursor = System.Windows.Forms.Cursors.Default
        Me.search3_Command.Enabled = False
        Me.search3_Command.ForeColor = System.Drawing.SystemColors.ControlText
        Me.search3_Command.Location = New System.Drawing.Point(400, 64)
        Me.search3_Command.Name = "search3_Command"
        Me.search3_Command.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.search3_Command.Size = New System.Drawing.Size(65, 20)
        Me.search3_Command.TabIndex = 98
        Me.search3_Command.Text = "検索"
        Me.search3_Command.UseVisualStyleBackColor = False
        Me.accountCd3_Combo.BackColor = System.Drawing.SystemColors.Window
        Me.accountCd3_Combo.Cursor = System.Windows.Forms.Cursors.Default
        Me.accountCd3_Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.accountCd3_Combo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.accountCd3_Combo.Items.AddRange(New Object() {"一般", "特定", "全口座"})
        Me.accountCd3_Combo.Location = New System.Drawing.Point(64, NTP_RECV_TIMESTAMP)
        Me.accountCd3_Combo.Name = "accountCd3_Combo"
        Me.accountCd3_Combo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.accountCd3_Combo.Size = New System.Drawing.Size(73, 20)
        Me.accountCd3_Combo.TabIndex = 94
        Me._Label1_36.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_36.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_36.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_36, CType(36, Short))
        Me._Label1_36.Location = New System.Drawing.Point(136, NTP_RECV_TIMESTAMP)
        Me._Label1_36.Name = "_Label1_36"
        Me._Label1_36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_36.Size = New System.Drawing.Size(65, 17)
        Me._Label1_36.TabIndex = 218
        Me._Label1_36.Text = "状態："
        Me._Label1_36.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me._Label1_18.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_18.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_18, CType(18, Short))
        Me._Label1_18.Location = New System.Drawing.Point(136, NTP_RECV_TIMESTAMP)
        Me._Label1_18.Name = "_Label1_18"
        Me._Label1_18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_18.Size = New System.Drawing.Size(65, 17)
        Me._Label1_18.TabIndex = 112
        Me._Label1_18.Text = "取引種別："
        Me._Label1_18.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me._Label1_19.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_19.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_19, CType(19, Short))
        Me._Label1_19.Location = New System.Drawing.Point(328, NTP_RECV_TIMESTAMP)
        Me._Label1_19.Name = "_Label1_19"
        Me._Label1_19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_19.Size = New System.Drawing.Size(65, 17)
        Me._Label1_19.TabIndex = 102
        Me._Label1_19.Text = "銘柄コード："
        Me._Label1_17.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_17.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_17, CType(17, Short))
        Me._Label1_17.Location = New System.Drawing.Point(136, 64)
        Me._Label1_17.Name = "_Label1_17"
        Me._Label1_17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_17.Size = New System.Drawing.Size(65, 17)
        Me._Label1_17.TabIndex = 99
        Me._Label1_17.Text = "並び替え："
        Me._Label1_17.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me._Label1_16.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_16.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_16, CType(16, Short))
        Me._Label1_16.Location = New System.Drawing.Point(16, 64)
        Me._Label1_16.Name = "_Label1_16"
        Me._Label1_16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_16.Size = New System.Drawing.Size(41, 17)
        Me._Label1_16.TabIndex = 96
        Me._Label1_16.Text = "期間："
        Me._Label1_16.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me._Label1_15.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_15.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_15, CType(15, Short))
        Me._Label1_15.Location = New System.Drawing.Point(16, NTP_RECV_TIMESTAMP)
        Me._Label1_15.Name = "_Label1_15"
        Me._Label1_15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_15.Size = New System.Drawing.Size(41, 17)
        Me._Label1_15.TabIndex = 95
        Me._Label1_15.Text = "口座："
        Me._Label1_15.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Frame14.BackColor = System.Drawing.SystemColors.Control
        Me.Frame14.Controls.Add(Me.VScroll1)
        Me.Frame14.Controls.Add(Me.MSFlexGrid1)
        Me.Frame14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame14.Location = New System.Drawing.Point(16, 120)
        Me.Frame14.Name = "Frame14"
        Me.Frame14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame14.Size = New System.Drawing.Size(473, 446)
        Me.Frame14.TabIndex = 114
        Me.Frame14.TabStop = False
        Me.Frame14.Text = "注文状況"
        Me.VScroll1.Cursor = System.Windows.Forms.Cursors.Default
        Me.VScroll1.LargeChange = 1
        Me.VScroll1.Location = New System.Drawing.Point(448, 16)
        Me.VScroll1.Maximum = 32767
        Me.VScroll1.Name = "VScroll1"
        Me.VScroll1.Size = New System.Drawing.Size(17, 424)
        Me.VScroll1.TabIndex = 116
        Me.VScroll1.TabStop = True
        Me.MSFlexGrid1.Location = New System.Drawing.Point(8, 16)
        Me.MSFlexGrid1.Name = "MSFlexGrid1"
        Me.MSFlexGrid1.OcxState = CType(resources.GetObject("MSFlexGrid1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MSFlexGrid1.Size = New System.Drawing.Size(441, 424)
	End Sub
#End Region
End Class
