Partial Class deal_Form
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナによって生成されたコード"

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(deal_Form))
        Me.MSFlexGrid1.TabIndex = 115
        Me._SSTab1_TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me._SSTab1_TabPage3.Controls.Add(Me.GroupBox4)
        Me._SSTab1_TabPage3.Controls.Add(Me.GroupBox3)
        Me._SSTab1_TabPage3.Controls.Add(Me.GroupBox1)
        Me._SSTab1_TabPage3.Controls.Add(Me.GroupBox2)
        Me._SSTab1_TabPage3.Controls.Add(Me.Mail_Frame)
        Me._SSTab1_TabPage3.Controls.Add(Me.Frame15)
        Me._SSTab1_TabPage3.Controls.Add(Me.License_Frame)
        Me._SSTab1_TabPage3.Controls.Add(Me.Agent_Frame)
        Me._SSTab1_TabPage3.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage3.Name = "_SSTab1_TabPage3"
        Me._SSTab1_TabPage3.Size = New System.Drawing.Size(505, 581)
        Me._SSTab1_TabPage3.TabIndex = 3
        Me._SSTab1_TabPage3.Text = "設定"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Mail_Send_Button)
        Me.GroupBox4.Controls.Add(Me.ErrorComboBox)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Location = New System.Drawing.Point(15, 459)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(474, 50)
        Me.GroupBox4.TabIndex = 216
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "障害情報のメール送信"
        '
        'Mail_Send_Button
        '
        Me.Mail_Send_Button.Location = New System.Drawing.Point(391, 15)
        Me.Mail_Send_Button.Name = "Mail_Send_Button"
        Me.Mail_Send_Button.Size = New System.Drawing.Size(75, NTP_ORG_TIMESTAMP)
        Me.Mail_Send_Button.TabIndex = 109
        Me.Mail_Send_Button.Text = "メール送信"
        Me.Mail_Send_Button.UseVisualStyleBackColor = True
        '
        'ErrorComboBox
        '
        Me.ErrorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ErrorComboBox.FormattingEnabled = True
        Me.ErrorComboBox.Location = New System.Drawing.Point(76, 17)
        Me.ErrorComboBox.Name = "ErrorComboBox"
        Me.ErrorComboBox.Size = New System.Drawing.Size(307, 20)
        Me.ErrorComboBox.TabIndex = 108
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(4, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(69, 23)
        Me.Label3.TabIndex = 107
        Me.Label3.Text = "障害情報"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TrackBar1)
        Me.GroupBox3.Controls.Add(Me.OperatorComboBox)
        Me.GroupBox3.Controls.Add(Me.TargetPriceTextBox)
        Me.GroupBox3.Controls.Add(Me.CurrentPriceLabel)
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(14, 407)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(324, 46)
        Me.GroupBox3.TabIndex = 215
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "音声通知情報　　判定条件　　　　　 設定株価 　　　　音量"
        '
        'TrackBar1
        '
        Me.TrackBar1.AutoSize = False
        Me.TrackBar1.LargeChange = 1
        Me.TrackBar1.Location = New System.Drawing.Point(253, 15)
        Me.TrackBar1.Maximum = 4
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(65, 25)
        Me.TrackBar1.TabIndex = 110
        Me.TrackBar1.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'OperatorComboBox
        '
        Me.OperatorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OperatorComboBox.FormattingEnabled = True
        Me.OperatorComboBox.Location = New System.Drawing.Point(77, 18)
        Me.OperatorComboBox.Name = "OperatorComboBox"
        Me.OperatorComboBox.Size = New System.Drawing.Size(85, 20)
        Me.OperatorComboBox.TabIndex = 108
        '
        'TargetPriceTextBox
        '
        Me.TargetPriceTextBox.Location = New System.Drawing.Point(168, 18)
        Me.TargetPriceTextBox.Name = "TargetPriceTextBox"
        Me.TargetPriceTextBox.Size = New System.Drawing.Size(85, 19)
        Me.TargetPriceTextBox.TabIndex = 107
        Me.TargetPriceTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CurrentPriceLabel
        '
        Me.CurrentPriceLabel.BackColor = System.Drawing.SystemColors.Control
        Me.CurrentPriceLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CurrentPriceLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CurrentPriceLabel.Location = New System.Drawing.Point(6, 21)
        Me.CurrentPriceLabel.Name = "CurrentPriceLabel"
        Me.CurrentPriceLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CurrentPriceLabel.Size = New System.Drawing.Size(68, 17)
        Me.CurrentPriceLabel.TabIndex = 106
        Me.CurrentPriceLabel.Text = "現在株価　"
        Me.CurrentPriceLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.DDE_RadioButton2)
        Me.GroupBox1.Controls.Add(Me.DDE_RadioButton1)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 300)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(474, 45)
        Me.GroupBox1.TabIndex = 214
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "為替取得元（ＤＤＥサーバ）"
        '
        'DDE_RadioButton2
        '
        Me.DDE_RadioButton2.AutoSize = True
        Me.DDE_RadioButton2.Location = New System.Drawing.Point(131, 18)
        Me.DDE_RadioButton2.Name = "DDE_RadioButton2"
        Me.DDE_RadioButton2.Size = New System.Drawing.Size(77, 16)
        Me.DDE_RadioButton2.TabIndex = 1
        Me.DDE_RadioButton2.TabStop = True
        Me.DDE_RadioButton2.Text = "ＦＸ（ＭＴ４）"
        Me.DDE_RadioButton2.UseVisualStyleBackColor = True
        '
        'DDE_RadioButton1
        '
        Me.DDE_RadioButton1.AutoSize = True
        Me.DDE_RadioButton1.Location = New System.Drawing.Point(10, 18)
        Me.DDE_RadioButton1.Name = "DDE_RadioButton1"
        Me.DDE_RadioButton1.Size = New System.Drawing.Size(86, 16)
        Me.DDE_RadioButton1.TabIndex = 0
        Me.DDE_RadioButton1.TabStop = True
        Me.DDE_RadioButton1.Text = "楽天（ＲＳＳ）"
        Me.DDE_RadioButton1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.getButton)
        Me.GroupBox2.Controls.Add(Me.hostBox)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(16, 351)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(473, 50)
        Me.GroupBox2.TabIndex = 213
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "時刻補正情報"
        '
        'getButton
        '
        Me.getButton.Location = New System.Drawing.Point(390, 17)
        Me.getButton.Name = "getButton"
        Me.getButton.Size = New System.Drawing.Size(75, NTP_ORG_TIMESTAMP)
        Me.getButton.TabIndex = 108
        Me.getButton.Text = "時刻取得"
        Me.getButton.UseVisualStyleBackColor = True
        '
        'hostBox
        '
        Me.hostBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.hostBox.FormattingEnabled = True
        Me.hostBox.Location = New System.Drawing.Point(104, 21)
        Me.hostBox.Name = "hostBox"
        Me.hostBox.Size = New System.Drawing.Size(278, 20)
        Me.hostBox.TabIndex = 107
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(5, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(92, 17)
        Me.Label2.TabIndex = 106
        Me.Label2.Text = "ＮＴＰサーバホスト"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Mail_Frame
        '
        Me.Mail_Frame.Controls.Add(Me.Mail_Pass_TextBox)
        Me.Mail_Frame.Controls.Add(Me.Mail_Login_TextBox)
        Me.Mail_Frame.Controls.Add(Me.Mail_Pass_Label)
        Me.Mail_Frame.Controls.Add(Me.Mail_Login_Label)
        Me.Mail_Frame.Controls.Add(Me.Mail_Port_TextBox)
        Me.Mail_Frame.Controls.Add(Me.Mail_Receive_TextBox)
        Me.Mail_Frame.Controls.Add(Me.Mail_Send_TextBox)
        Me.Mail_Frame.Controls.Add(Me.Mail_Server_TextBox)
        Me.Mail_Frame.Controls.Add(Me.Mail_Port_Label)
        Me.Mail_Frame.Controls.Add(Me.Mail_Receive_Label)
        Me.Mail_Frame.Controls.Add(Me.Mail_Send_Label)
        Me.Mail_Frame.Controls.Add(Me.Mail_Server_Label)
        Me.Mail_Frame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Mail_Frame.Location = New System.Drawing.Point(17, 95)
        Me.Mail_Frame.Name = "Mail_Frame"
        Me.Mail_Frame.Size = New System.Drawing.Size(472, 104)
        Me.Mail_Frame.TabIndex = 212
        Me.Mail_Frame.TabStop = False
        Me.Mail_Frame.Text = "メール通知"
        '
        'Mail_Pass_TextBox
        '
        Me.Mail_Pass_TextBox.Location = New System.Drawing.Point(380, 73)
        Me.Mail_Pass_TextBox.Name = "Mail_Pass_TextBox"
        Me.Mail_Pass_TextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Mail_Pass_TextBox.Size = New System.Drawing.Size(77, 19)
        Me.Mail_Pass_TextBox.TabIndex = 11
        '
        'Mail_Login_TextBox
        '
        Me.Mail_Login_TextBox.Location = New System.Drawing.Point(380, 46)
        Me.Mail_Login_TextBox.Name = "Mail_Login_TextBox"
        Me.Mail_Login_TextBox.Size = New System.Drawing.Size(77, 19)
        Me.Mail_Login_TextBox.TabIndex = 10
        '
        'Mail_Pass_Label
        '
        Me.Mail_Pass_Label.Location = New System.Drawing.Point(309, 76)
        Me.Mail_Pass_Label.Name = "Mail_Pass_Label"
        Me.Mail_Pass_Label.Size = New System.Drawing.Size(72, 17)
        Me.Mail_Pass_Label.TabIndex = 9
        Me.Mail_Pass_Label.Text = "パスワード"
        '
        'Mail_Login_Label
        '
        Me.Mail_Login_Label.Location = New System.Drawing.Point(309, 51)
        Me.Mail_Login_Label.Name = "Mail_Login_Label"
        Me.Mail_Login_Label.Size = New System.Drawing.Size(72, 17)
        Me.Mail_Login_Label.TabIndex = 8
        Me.Mail_Login_Label.Text = "ログイン名"
        '
        'Mail_Port_TextBox
        '
        Me.Mail_Port_TextBox.Location = New System.Drawing.Point(380, 21)
        Me.Mail_Port_TextBox.Name = "Mail_Port_TextBox"
        Me.Mail_Port_TextBox.Size = New System.Drawing.Size(77, 19)
        Me.Mail_Port_TextBox.TabIndex = 7
        '
        'Mail_Receive_TextBox
        '
        Me.Mail_Receive_TextBox.Location = New System.Drawing.Point(103, 74)
        Me.Mail_Receive_TextBox.Name = "Mail_Receive_TextBox"
        Me.Mail_Receive_TextBox.Size = New System.Drawing.Size(200, 19)
        Me.Mail_Receive_TextBox.TabIndex = 6
        '
        'Mail_Send_TextBox
        '
        Me.Mail_Send_TextBox.Location = New System.Drawing.Point(103, 49)
        Me.Mail_Send_TextBox.Name = "Mail_Send_TextBox"
        Me.Mail_Send_TextBox.Size = New System.Drawing.Size(200, 19)
        Me.Mail_Send_TextBox.TabIndex = 5
        '
        'Mail_Server_TextBox
        '
        Me.Mail_Server_TextBox.Location = New System.Drawing.Point(103, NTP_ORG_TIMESTAMP)
        Me.Mail_Server_TextBox.Name = "Mail_Server_TextBox"
        Me.Mail_Server_TextBox.Size = New System.Drawing.Size(201, 19)
        Me.Mail_Server_TextBox.TabIndex = 4
        '
        'Mail_Receive_Label
        '
        Me.Mail_Receive_Label.Location = New System.Drawing.Point(8, 77)
        Me.Mail_Receive_Label.Name = "Mail_Receive_Label"
        Me.Mail_Receive_Label.Size = New System.Drawing.Size(89, 18)
        Me.Mail_Receive_Label.TabIndex = 2
        Me.Mail_Receive_Label.Text = "送信先アドレス："
        Me.Mail_Receive_Label.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Mail_Send_Label
        '
        Me.Mail_Send_Label.Location = New System.Drawing.Point(8, 49)
        Me.Mail_Send_Label.Name = "Mail_Send_Label"
        Me.Mail_Send_Label.Size = New System.Drawing.Size(89, 18)
        Me.Mail_Send_Label.TabIndex = 1
        Me.Mail_Send_Label.Text = "送信元アドレス："
        Me.Mail_Send_Label.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Mail_Server_Label
        '
        Me.Mail_Server_Label.Location = New System.Drawing.Point(8, NTP_ORG_TIMESTAMP)
        Me.Mail_Server_Label.Name = "Mail_Server_Label"
        Me.Mail_Server_Label.Size = New System.Drawing.Size(89, 17)
        Me.Mail_Server_Label.TabIndex = 0
        Me.Mail_Server_Label.Text = "ＳＭＴＰサーバ名："
        Me.Mail_Server_Label.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Frame15
        '
        Me.Frame15.BackColor = System.Drawing.SystemColors.Control
        Me.Frame15.Controls.Add(Me.Login_Button2)
        Me.Frame15.Controls.Add(Me.CorporateReport_Button)
        Me.Frame15.Controls.Add(Me._DealPassWord_Text_3)
        Me.Frame15.Controls.Add(Me._LoginPassWord_Text_3)
        Me.Frame15.Controls.Add(Me._LoginId_Text_3)
        Me.Frame15.Controls.Add(Me._Company_Option_3)
        Me.Frame15.Controls.Add(Me._Company_Option_1)
        Me.Frame15.Controls.Add(Me._Company_Option_2)
        Me.Frame15.Controls.Add(Me._DealPassWord_Text_2)
        Me.Frame15.Controls.Add(Me._LoginPassWord_Text_2)
        Me.Frame15.Controls.Add(Me._LoginId_Text_2)
        Me.Frame15.Controls.Add(Me._DealPassWord_Text_1)
        Me.Frame15.Controls.Add(Me._LoginPassWord_Text_1)
        Me.Frame15.Controls.Add(Me._LoginId_Text_1)
        Me.Frame15.Controls.Add(Me._Company_Option_0)
        Me.Frame15.Controls.Add(Me._DealPassWord_Text_0)
        Me.Frame15.Controls.Add(Me._LoginPassWord_Text_0)
        Me.Frame15.Controls.Add(Me._LoginId_Text_0)
        Me.Frame15.Controls.Add(Me._Label1_22)
        Me.Frame15.Controls.Add(Me._Label1_21)
        Me.Frame15.Controls.Add(Me._Label1_20)
        Me.Frame15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame15.Location = New System.Drawing.Point(16, 205)
        Me.Frame15.Name = "Frame15"
        Me.Frame15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame15.Size = New System.Drawing.Size(473, 89)
        Me.Frame15.TabIndex = 104
        Me.Frame15.TabStop = False
        Me.Frame15.Text = "ログイン・パスワード情報"
        '
        'Login_Button2
        '
        Me.Login_Button2.Location = New System.Drawing.Point(321, 60)
        Me.Login_Button2.Name = "Login_Button2"
        Me.Login_Button2.Size = New System.Drawing.Size(70, 20)
        Me.Login_Button2.TabIndex = 230
        Me.Login_Button2.Text = "ログイン２"
        Me.Login_Button2.UseVisualStyleBackColor = True
        '
        'CorporateReport_Button
        '
        Me.CorporateReport_Button.Enabled = False
        Me.CorporateReport_Button.Location = New System.Drawing.Point(397, 59)
        Me.CorporateReport_Button.Name = "CorporateReport_Button"
        Me.CorporateReport_Button.Size = New System.Drawing.Size(68, 21)
        Me.CorporateReport_Button.TabIndex = 229
        Me.CorporateReport_Button.Text = "四季報"
        Me.CorporateReport_Button.UseVisualStyleBackColor = True
        '
        '_DealPassWord_Text_3
        '
        Me._DealPassWord_Text_3.AcceptsReturn = True
        Me._DealPassWord_Text_3.BackColor = System.Drawing.SystemColors.Window
        Me._DealPassWord_Text_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._DealPassWord_Text_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._DealPassWord_Text_3.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.DealPassWord_Text.SetIndex(Me._DealPassWord_Text_3, CType(3, Short))
        Me._DealPassWord_Text_3.Location = New System.Drawing.Point(104, 64)
        Me._DealPassWord_Text_3.MaxLength = 0
        Me._DealPassWord_Text_3.Name = "_DealPassWord_Text_3"
        Me._DealPassWord_Text_3.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me._DealPassWord_Text_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._DealPassWord_Text_3.Size = New System.Drawing.Size(105, 19)
        Me._DealPassWord_Text_3.TabIndex = 228
        '
        '_LoginPassWord_Text_3
        '
        Me._LoginPassWord_Text_3.AcceptsReturn = True
        Me._LoginPassWord_Text_3.BackColor = System.Drawing.SystemColors.Window
        Me._LoginPassWord_Text_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._LoginPassWord_Text_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._LoginPassWord_Text_3.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.LoginPassWord_Text.SetIndex(Me._LoginPassWord_Text_3, CType(3, Short))
        Me._LoginPassWord_Text_3.Location = New System.Drawing.Point(104, NTP_TRANS_TIMESTAMP)
        Me._LoginPassWord_Text_3.MaxLength = 0
        Me._LoginPassWord_Text_3.Name = "_LoginPassWord_Text_3"
        Me._LoginPassWord_Text_3.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me._LoginPassWord_Text_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LoginPassWord_Text_3.Size = New System.Drawing.Size(105, 19)
        Me._LoginPassWord_Text_3.TabIndex = 227
        '
        '_LoginId_Text_3
        '
        Me._LoginId_Text_3.AcceptsReturn = True
        Me._LoginId_Text_3.BackColor = System.Drawing.SystemColors.Window
        Me._LoginId_Text_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._LoginId_Text_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LoginId_Text.SetIndex(Me._LoginId_Text_3, CType(3, Short))
        Me._LoginId_Text_3.Location = New System.Drawing.Point(104, 16)
        Me._LoginId_Text_3.MaxLength = 0
        Me._LoginId_Text_3.Name = "_LoginId_Text_3"
        Me._LoginId_Text_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LoginId_Text_3.Size = New System.Drawing.Size(105, 19)
        Me._LoginId_Text_3.TabIndex = 226
        '
        '_Company_Option_3
        '
        Me._Company_Option_3.BackColor = System.Drawing.SystemColors.Control
        Me._Company_Option_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Company_Option_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Company_Option.SetIndex(Me._Company_Option_3, CType(3, Short))
        Me._Company_Option_3.Location = New System.Drawing.Point(337, 13)
        Me._Company_Option_3.Name = "_Company_Option_3"
        Me._Company_Option_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Company_Option_3.Size = New System.Drawing.Size(113, 19)
        Me._Company_Option_3.TabIndex = 225
        Me._Company_Option_3.TabStop = True
        Me._Company_Option_3.Text = "カブドットコム証券"
        Me._Company_Option_3.UseVisualStyleBackColor = False
        '
        '_Company_Option_1
        '
        Me._Company_Option_1.BackColor = System.Drawing.SystemColors.Control
        Me._Company_Option_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Company_Option_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Company_Option.SetIndex(Me._Company_Option_1, CType(1, Short))
        Me._Company_Option_1.Location = New System.Drawing.Point(216, NTP_TRANS_TIMESTAMP)
        Me._Company_Option_1.Name = "_Company_Option_1"
        Me._Company_Option_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Company_Option_1.Size = New System.Drawing.Size(88, 17)
        Me._Company_Option_1.TabIndex = 224
        Me._Company_Option_1.TabStop = True
        Me._Company_Option_1.Text = "松井証券"
        Me._Company_Option_1.UseVisualStyleBackColor = False
        '
        '_Company_Option_2
        '
        Me._Company_Option_2.BackColor = System.Drawing.SystemColors.Control
        Me._Company_Option_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Company_Option_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Company_Option.SetIndex(Me._Company_Option_2, CType(2, Short))
        Me._Company_Option_2.Location = New System.Drawing.Point(216, 64)
        Me._Company_Option_2.Name = "_Company_Option_2"
        Me._Company_Option_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Company_Option_2.Size = New System.Drawing.Size(106, 17)
        Me._Company_Option_2.TabIndex = 223
        Me._Company_Option_2.Text = "野村ネット証券"
        Me._Company_Option_2.UseVisualStyleBackColor = False
        '
        '_DealPassWord_Text_2
        '
        Me._DealPassWord_Text_2.AcceptsReturn = True
        Me._DealPassWord_Text_2.BackColor = System.Drawing.SystemColors.Window
        Me._DealPassWord_Text_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._DealPassWord_Text_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._DealPassWord_Text_2.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.DealPassWord_Text.SetIndex(Me._DealPassWord_Text_2, CType(2, Short))
        Me._DealPassWord_Text_2.Location = New System.Drawing.Point(104, 64)
        Me._DealPassWord_Text_2.MaxLength = 0
        Me._DealPassWord_Text_2.Name = "_DealPassWord_Text_2"
        Me._DealPassWord_Text_2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me._DealPassWord_Text_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._DealPassWord_Text_2.Size = New System.Drawing.Size(105, 19)
        Me._DealPassWord_Text_2.TabIndex = 222
        '
        '_LoginPassWord_Text_2
        '
        Me._LoginPassWord_Text_2.AcceptsReturn = True
        Me._LoginPassWord_Text_2.BackColor = System.Drawing.SystemColors.Window
        Me._LoginPassWord_Text_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._LoginPassWord_Text_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._LoginPassWord_Text_2.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.LoginPassWord_Text.SetIndex(Me._LoginPassWord_Text_2, CType(2, Short))
        Me._LoginPassWord_Text_2.Location = New System.Drawing.Point(104, NTP_TRANS_TIMESTAMP)
        Me._LoginPassWord_Text_2.MaxLength = 0
        Me._LoginPassWord_Text_2.Name = "_LoginPassWord_Text_2"
        Me._LoginPassWord_Text_2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me._LoginPassWord_Text_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LoginPassWord_Text_2.Size = New System.Drawing.Size(105, 19)
        Me._LoginPassWord_Text_2.TabIndex = 221
        '
        '_LoginId_Text_2
        '
        Me._LoginId_Text_2.AcceptsReturn = True
        Me._LoginId_Text_2.BackColor = System.Drawing.SystemColors.Window
        Me._LoginId_Text_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._LoginId_Text_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LoginId_Text.SetIndex(Me._LoginId_Text_2, CType(2, Short))
        Me._LoginId_Text_2.Location = New System.Drawing.Point(104, 16)
        Me._LoginId_Text_2.MaxLength = 0
        Me._LoginId_Text_2.Name = "_LoginId_Text_2"
        Me._LoginId_Text_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LoginId_Text_2.Size = New System.Drawing.Size(105, 19)
        Me._LoginId_Text_2.TabIndex = 220
        '
        '_DealPassWord_Text_1
        '
        Me._DealPassWord_Text_1.AcceptsReturn = True
        Me._DealPassWord_Text_1.BackColor = System.Drawing.SystemColors.Window
        Me._DealPassWord_Text_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._DealPassWord_Text_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._DealPassWord_Text_1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.DealPassWord_Text.SetIndex(Me._DealPassWord_Text_1, CType(1, Short))
        Me._DealPassWord_Text_1.Location = New System.Drawing.Point(104, 64)
        Me._DealPassWord_Text_1.MaxLength = 0
        Me._DealPassWord_Text_1.Name = "_DealPassWord_Text_1"
        Me._DealPassWord_Text_1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me._DealPassWord_Text_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._DealPassWord_Text_1.Size = New System.Drawing.Size(105, 19)
        Me._DealPassWord_Text_1.TabIndex = 217
        '
        '_LoginPassWord_Text_1
        '
        Me._LoginPassWord_Text_1.AcceptsReturn = True
        Me._LoginPassWord_Text_1.BackColor = System.Drawing.SystemColors.Window
        Me._LoginPassWord_Text_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._LoginPassWord_Text_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._LoginPassWord_Text_1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.LoginPassWord_Text.SetIndex(Me._LoginPassWord_Text_1, CType(1, Short))
        Me._LoginPassWord_Text_1.Location = New System.Drawing.Point(104, NTP_TRANS_TIMESTAMP)
        Me._LoginPassWord_Text_1.MaxLength = 0
        Me._LoginPassWord_Text_1.Name = "_LoginPassWord_Text_1"
        Me._LoginPassWord_Text_1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me._LoginPassWord_Text_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LoginPassWord_Text_1.Size = New System.Drawing.Size(105, 19)
        Me._LoginPassWord_Text_1.TabIndex = 216
        '
        '_LoginId_Text_1
        '
        Me._LoginId_Text_1.AcceptsReturn = True
        Me._LoginId_Text_1.BackColor = System.Drawing.SystemColors.Window
        Me._LoginId_Text_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._LoginId_Text_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LoginId_Text.SetIndex(Me._LoginId_Text_1, CType(1, Short))
        Me._LoginId_Text_1.Location = New System.Drawing.Point(104, 16)
        Me._LoginId_Text_1.MaxLength = 0
        Me._LoginId_Text_1.Name = "_LoginId_Text_1"
        Me._LoginId_Text_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LoginId_Text_1.Size = New System.Drawing.Size(105, 19)
        Me._LoginId_Text_1.TabIndex = 215
        '
        '_Company_Option_0
        '
        Me._Company_Option_0.BackColor = System.Drawing.SystemColors.Control
        Me._Company_Option_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Company_Option_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Company_Option.SetIndex(Me._Company_Option_0, CType(0, Short))
        Me._Company_Option_0.Location = New System.Drawing.Point(216, 16)
        Me._Company_Option_0.Name = "_Company_Option_0"
        Me._Company_Option_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Company_Option_0.Size = New System.Drawing.Size(88, 17)
        Me._Company_Option_0.TabIndex = 214
        Me._Company_Option_0.TabStop = True
        Me._Company_Option_0.Text = "楽天証券"
        Me._Company_Option_0.UseVisualStyleBackColor = False
        '
        '_DealPassWord_Text_0
        '
        Me._DealPassWord_Text_0.AcceptsReturn = True
        Me._DealPassWord_Text_0.BackColor = System.Drawing.SystemColors.Window
        Me._DealPassWord_Text_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._DealPassWord_Text_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._DealPassWord_Text_0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.DealPassWord_Text.SetIndex(Me._DealPassWord_Text_0, CType(0, Short))
        Me._DealPassWord_Text_0.Location = New System.Drawing.Point(104, 64)
        Me._DealPassWord_Text_0.MaxLength = 0
        Me._DealPassWord_Text_0.Name = "_DealPassWord_Text_0"
        Me._DealPassWord_Text_0.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me._DealPassWord_Text_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._DealPassWord_Text_0.Size = New System.Drawing.Size(105, 19)
        Me._DealPassWord_Text_0.TabIndex = 110
        '
        '_LoginPassWord_Text_0
        '
        Me._LoginPassWord_Text_0.AcceptsReturn = True
        Me._LoginPassWord_Text_0.BackColor = System.Drawing.SystemColors.Window
        Me._LoginPassWord_Text_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._LoginPassWord_Text_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._LoginPassWord_Text_0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.LoginPassWord_Text.SetIndex(Me._LoginPassWord_Text_0, CType(0, Short))
        Me._LoginPassWord_Text_0.Location = New System.Drawing.Point(104, NTP_TRANS_TIMESTAMP)
        Me._LoginPassWord_Text_0.MaxLength = 0
        Me._LoginPassWord_Text_0.Name = "_LoginPassWord_Text_0"
        Me._LoginPassWord_Text_0.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me._LoginPassWord_Text_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LoginPassWord_Text_0.Size = New System.Drawing.Size(105, 19)
        Me._LoginPassWord_Text_0.TabIndex = 109
        '
        '_LoginId_Text_0
        '
        Me._LoginId_Text_0.AcceptsReturn = True
        Me._LoginId_Text_0.BackColor = System.Drawing.SystemColors.Window
        Me._LoginId_Text_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._LoginId_Text_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LoginId_Text.SetIndex(Me._LoginId_Text_0, CType(0, Short))
        Me._LoginId_Text_0.Location = New System.Drawing.Point(104, 16)
        Me._LoginId_Text_0.MaxLength = 0
        Me._LoginId_Text_0.Name = "_LoginId_Text_0"
        Me._LoginId_Text_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LoginId_Text_0.Size = New System.Drawing.Size(105, 19)
        Me._LoginId_Text_0.TabIndex = 108
        '
        '_Label1_22
        '
        Me._Label1_22.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_22.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_22, CType(22, Short))
        Me._Label1_22.Location = New System.Drawing.Point(8, 64)
        Me._Label1_22.Name = "_Label1_22"
        Me._Label1_22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_22.Size = New System.Drawing.Size(89, 17)
        Me._Label1_22.TabIndex = 107
        Me._Label1_22.Text = "取引暗証番号："
        Me._Label1_22.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_Label1_21
        '
        Me._Label1_21.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_21.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_21, CType(21, Short))
        Me._Label1_21.Location = New System.Drawing.Point(8, NTP_TRANS_TIMESTAMP)
        Me._Label1_21.Name = "_Label1_21"
        Me._Label1_21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_21.Size = New System.Drawing.Size(89, 17)
        Me._Label1_21.TabIndex = 106
        Me._Label1_21.Text = "パスワード："
        Me._Label1_21.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_Label1_20
        '
        Me._Label1_20.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_20.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_20, CType(20, Short))
        Me._Label1_20.Location = New System.Drawing.Point(8, 16)
        Me._Label1_20.Name = "_Label1_20"
        Me._Label1_20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_20.Size = New System.Drawing.Size(89, 17)
        Me._Label1_20.TabIndex = 105
        Me._Label1_20.Text = "ログインＩＤ："
        Me._Label1_20.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Agent_Frame
        '
        Me.Agent_Frame.BackColor = System.Drawing.SystemColors.Control
        Me.Agent_Frame.Controls.Add(Me.Agent_Command)
        Me.Agent_Frame.Controls.Add(Me.Agent_Text)
        Me.Agent_Frame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Agent_Frame.Location = New System.Drawing.Point(248, 16)
        Me.Agent_Frame.Name = "Agent_Frame"
        Me.Agent_Frame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Agent_Frame.Size = New System.Drawing.Size(241, 73)
        Me.Agent_Frame.TabIndex = 211
        Me.Agent_Frame.TabStop = False
        Me.Agent_Frame.Text = "音声通知（Agentキャラクタ指定）"
        '
        'Agent_Command
        '
        Me.Agent_Command.BackColor = System.Drawing.SystemColors.Control
        Me.Agent_Command.Cursor = System.Windows.Forms.Cursors.Default
        Me.Agent_Command.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Agent_Command.Location = New System.Drawing.Point(194, NTP_ORG_TIMESTAMP)
        Me.Agent_Command.Name = "Agent_Command"
        Me.Agent_Command.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Agent_Command.Size = New System.Drawing.Size(41, 22)
        Me.Agent_Command.TabIndex = 213
        Me.Agent_Command.Text = "検索"
        Me.Agent_Command.UseVisualStyleBackColor = False
        '
        'Agent_Text
        '
        Me.Agent_Text.AcceptsReturn = True
        Me.Agent_Text.BackColor = System.Drawing.SystemColors.Window
        Me.Agent_Text.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Agent_Text.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Agent_Text.Location = New System.Drawing.Point(8, NTP_ORG_TIMESTAMP)
        Me.Agent_Text.MaxLength = 0
        Me.Agent_Text.Name = "Agent_Text"
        Me.Agent_Text.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Agent_Text.Size = New System.Drawing.Size(177, 19)
        Me.Agent_Text.TabIndex = 212
        '
        '_SSTab1_TabPage4
        '
        Me._SSTab1_TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me._SSTab1_TabPage4.Controls.Add(Me.DateTimePicker1)
        Me._SSTab1_TabPage4.Controls.Add(Me._oHttpResponse_RichTextBox_1)
        Me._SSTab1_TabPage4.Controls.Add(Me._oHttpResponse_RichTextBox_2)
        Me._SSTab1_TabPage4.Controls.Add(Me._oHttpResponse_RichTextBox_0)
        Me._SSTab1_TabPage4.Controls.Add(Me.evaluation_Command)
        Me._SSTab1_TabPage4.Controls.Add(Me.InputAnalysis_Command)
        Me._SSTab1_TabPage4.Controls.Add(Me.testfile_Text)
        Me._SSTab1_TabPage4.Controls.Add(Me.oHttpResponseFrame)
        Me._SSTab1_TabPage4.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage4.Name = "_SSTab1_TabPage4"
        Me._SSTab1_TabPage4.Size = New System.Drawing.Size(505, 581)
        Me._SSTab1_TabPage4.TabIndex = 4
        Me._SSTab1_TabPage4.Text = "保守"
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.CustomFormat = "yyyy年 MM月 dd日(ddd)"
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker1.Location = New System.Drawing.Point(268, 17)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(151, 19)
        Me.DateTimePicker1.TabIndex = 251
        '
        '_oHttpResponse_RichTextBox_1
        '
        Me._oHttpResponse_RichTextBox_1.BackColor = System.Drawing.Color.White
        Me._oHttpResponse_RichTextBox_1.ContextMenuStrip = Me.AutoVerbMenu
        Me._oHttpResponse_RichTextBox_1.Location = New System.Drawing.Point(16, 70)
        Me._oHttpResponse_RichTextBox_1.Name = "_oHttpResponse_RichTextBox_1"
        Me._oHttpResponse_RichTextBox_1.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me._oHttpResponse_RichTextBox_1.Size = New System.Drawing.Size(473, 498)
        Me._oHttpResponse_RichTextBox_1.TabIndex = 250
        Me._oHttpResponse_RichTextBox_1.Text = ""
        '
        'AutoVerbMenu
        '
        Me.AutoVerbMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Undo, Me.ToolStripSeparator1, Me.Cut, Me.Copy, Me.Paste, Me.Delete, Me.SelectAll})
        Me.AutoVerbMenu.Name = "AutoVerbMenu"
        Me.AutoVerbMenu.ShowImageMargin = False
        Me.AutoVerbMenu.Size = New System.Drawing.Size(136, 142)
        '
        'Undo
        '
        Me.Undo.Name = "Undo"
        Me.Undo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.Undo.Size = New System.Drawing.Size(135, 22)
        Me.Undo.Text = "Undo"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(132, 6)
        '
        'Cut
        '
        Me.Cut.Name = "Cut"
        Me.Cut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.Cut.Size = New System.Drawing.Size(135, 22)
        Me.Cut.Text = "Cut"
        '
        'Copy
        '
        Me.Copy.Name = "Copy"
        Me.Copy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.Copy.Size = New System.Drawing.Size(135, 22)
        Me.Copy.Text = "Copy"
        '
        'Paste
        '
        Me.Paste.Name = "Paste"
        Me.Paste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.Paste.Size = New System.Drawing.Size(135, 22)
        Me.Paste.Text = "Paste"
        '
        'Delete
        '
        Me.Delete.Name = "Delete"
        Me.Delete.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.Delete.Size = New System.Drawing.Size(135, 22)
        Me.Delete.Text = "Delete"
        '
        'SelectAll
        '
        Me.SelectAll.Name = "SelectAll"
        Me.SelectAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.SelectAll.Size = New System.Drawing.Size(135, 22)
        Me.SelectAll.Text = "SelectAll"
        '
        '_oHttpResponse_RichTextBox_2
        '
        Me._oHttpResponse_RichTextBox_2.BackColor = System.Drawing.Color.White
        Me._oHttpResponse_RichTextBox_2.ContextMenuStrip = Me.AutoVerbMenu
        Me._oHttpResponse_RichTextBox_2.Location = New System.Drawing.Point(16, 70)
        Me._oHttpResponse_RichTextBox_2.Name = "_oHttpResponse_RichTextBox_2"
        Me._oHttpResponse_RichTextBox_2.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me._oHttpResponse_RichTextBox_2.Size = New System.Drawing.Size(473, 420)
        Me._oHttpResponse_RichTextBox_2.TabIndex = 249
        Me._oHttpResponse_RichTextBox_2.Text = ""
        '
        '_oHttpResponse_RichTextBox_0
        '
        Me._oHttpResponse_RichTextBox_0.BackColor = System.Drawing.Color.White
        Me._oHttpResponse_RichTextBox_0.ContextMenuStrip = Me.AutoVerbMenu
        Me._oHttpResponse_RichTextBox_0.Location = New System.Drawing.Point(16, 70)
        Me._oHttpResponse_RichTextBox_0.Name = "_oHttpResponse_RichTextBox_0"
        Me._oHttpResponse_RichTextBox_0.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me._oHttpResponse_RichTextBox_0.Size = New System.Drawing.Size(473, 420)
        Me._oHttpResponse_RichTextBox_0.TabIndex = 248
        Me._oHttpResponse_RichTextBox_0.Text = ""
        '
        'evaluation_Command
        '
        Me.evaluation_Command.BackColor = System.Drawing.SystemColors.Control
        Me.evaluation_Command.Cursor = System.Windows.Forms.Cursors.Default
        Me.evaluation_Command.ForeColor = System.Drawing.SystemColors.ControlText
        Me.evaluation_Command.Location = New System.Drawing.Point(428, 14)
        Me.evaluation_Command.Name = "evaluation_Command"
        Me.evaluation_Command.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.evaluation_Command.Size = New System.Drawing.Size(65, 22)
        Me.evaluation_Command.TabIndex = 247
        Me.evaluation_Command.Text = "評価"
        Me.evaluation_Command.UseVisualStyleBackColor = False
        '
        'InputAnalysis_Command
        '
        Me.InputAnalysis_Command.BackColor = System.Drawing.SystemColors.Control
        Me.InputAnalysis_Command.Cursor = System.Windows.Forms.Cursors.Default
        Me.InputAnalysis_Command.ForeColor = System.Drawing.SystemColors.ControlText
        Me.InputAnalysis_Command.Location = New System.Drawing.Point(428, 42)
        Me.InputAnalysis_Command.Name = "InputAnalysis_Command"
        Me.InputAnalysis_Command.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InputAnalysis_Command.Size = New System.Drawing.Size(65, 22)
        Me.InputAnalysis_Command.TabIndex = 123
        Me.InputAnalysis_Command.Text = "入力解析"
        Me.InputAnalysis_Command.UseVisualStyleBackColor = False
        '
        'testfile_Text
        '
        Me.testfile_Text.AcceptsReturn = True
        Me.testfile_Text.BackColor = System.Drawing.SystemColors.Window
        Me.testfile_Text.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.testfile_Text.ForeColor = System.Drawing.SystemColors.WindowText
        Me.testfile_Text.Location = New System.Drawing.Point(268, 42)
        Me.testfile_Text.MaxLength = 0
        Me.testfile_Text.Name = "testfile_Text"
        Me.testfile_Text.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.testfile_Text.Size = New System.Drawing.Size(152, 19)
        Me.testfile_Text.TabIndex = 122
        '
        'oHttpResponseFrame
        '
        Me.oHttpResponseFrame.BackColor = System.Drawing.SystemColors.Control
        Me.oHttpResponseFrame.Controls.Add(Me._oHttpResponse_Option_2)
        Me.oHttpResponseFrame.Controls.Add(Me.oHttpResponse_Command)
        Me.oHttpResponseFrame.Controls.Add(Me._oHttpResponse_Option_1)
        Me.oHttpResponseFrame.Controls.Add(Me._oHttpResponse_Option_0)
        Me.oHttpResponseFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.oHttpResponseFrame.Location = New System.Drawing.Point(20, NTP_REF_ID)
        Me.oHttpResponseFrame.Name = "oHttpResponseFrame"
        Me.oHttpResponseFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.oHttpResponseFrame.Size = New System.Drawing.Size(241, 49)
        Me.oHttpResponseFrame.TabIndex = 121
        Me.oHttpResponseFrame.TabStop = False
        Me.oHttpResponseFrame.Text = "表示内容"
        '
        '_oHttpResponse_Option_2
        '
        Me._oHttpResponse_Option_2.BackColor = System.Drawing.SystemColors.Control
        Me._oHttpResponse_Option_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._oHttpResponse_Option_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._oHttpResponse_Option_2.Location = New System.Drawing.Point(120, NTP_ORG_TIMESTAMP)
        Me._oHttpResponse_Option_2.Name = "_oHttpResponse_Option_2"
        Me._oHttpResponse_Option_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._oHttpResponse_Option_2.Size = New System.Drawing.Size(56, 17)
        Me._oHttpResponse_Option_2.TabIndex = 245
        Me._oHttpResponse_Option_2.TabStop = True
        Me._oHttpResponse_Option_2.Text = "PARM"
        Me._oHttpResponse_Option_2.UseVisualStyleBackColor = False
        '
        'oHttpResponse_Command
        '
        Me.oHttpResponse_Command.BackColor = System.Drawing.SystemColors.Control
        Me.oHttpResponse_Command.Cursor = System.Windows.Forms.Cursors.Default
        Me.oHttpResponse_Command.ForeColor = System.Drawing.SystemColors.ControlText
        Me.oHttpResponse_Command.Location = New System.Drawing.Point(184, 18)
        Me.oHttpResponse_Command.Name = "oHttpResponse_Command"
        Me.oHttpResponse_Command.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.oHttpResponse_Command.Size = New System.Drawing.Size(49, 23)
        Me.oHttpResponse_Command.TabIndex = 123
        Me.oHttpResponse_Command.Text = "クリア"
        Me.oHttpResponse_Command.UseVisualStyleBackColor = False
        '
        '_oHttpResponse_Option_1
        '
        Me._oHttpResponse_Option_1.BackColor = System.Drawing.SystemColors.Control
        Me._oHttpResponse_Option_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._oHttpResponse_Option_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._oHttpResponse_Option_1.Location = New System.Drawing.Point(64, NTP_ORG_TIMESTAMP)
        Me._oHttpResponse_Option_1.Name = "_oHttpResponse_Option_1"
        Me._oHttpResponse_Option_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._oHttpResponse_Option_1.Size = New System.Drawing.Size(57, 17)
        Me._oHttpResponse_Option_1.TabIndex = 122
        Me._oHttpResponse_Option_1.TabStop = True
        Me._oHttpResponse_Option_1.Text = "TEXT"
        Me._oHttpResponse_Option_1.UseVisualStyleBackColor = False
        '
        '_oHttpResponse_Option_0
        '
        Me._oHttpResponse_Option_0.BackColor = System.Drawing.SystemColors.Control
        Me._oHttpResponse_Option_0.Checked = True
        Me._oHttpResponse_Option_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._oHttpResponse_Option_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._oHttpResponse_Option_0.Location = New System.Drawing.Point(8, NTP_ORG_TIMESTAMP)
        Me._oHttpResponse_Option_0.Name = "_oHttpResponse_Option_0"
        Me._oHttpResponse_Option_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._oHttpResponse_Option_0.Size = New System.Drawing.Size(57, 17)
        Me._oHttpResponse_Option_0.TabIndex = 121
        Me._oHttpResponse_Option_0.TabStop = True
        Me._oHttpResponse_Option_0.Text = "HTML"
        Me._oHttpResponse_Option_0.UseVisualStyleBackColor = False
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(8, 629)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(162, 35)
        Me.WebBrowser1.TabIndex = 212
        Me.WebBrowser1.Visible = False
        '
        'login_Command
        '
        Me.login_Command.BackColor = System.Drawing.SystemColors.Control
        Me.login_Command.Cursor = System.Windows.Forms.Cursors.Default
        Me.login_Command.ForeColor = System.Drawing.SystemColors.ControlText
        Me.login_Command.Location = New System.Drawing.Point(282, 629)
        Me.login_Command.Name = "login_Command"
        Me.login_Command.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.login_Command.Size = New System.Drawing.Size(73, 25)
        Me.login_Command.TabIndex = 0
        Me.login_Command.Text = "ログイン"
        Me.login_Command.UseVisualStyleBackColor = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'StatusBar1
        '
        Me.StatusBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.StatusBar1.Location = New System.Drawing.Point(0, 660)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.OcxState = CType(resources.GetObject("StatusBar1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.StatusBar1.Size = New System.Drawing.Size(529, 25)
        Me.StatusBar1.TabIndex = 86
        '
        'deal_Form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(529, 685)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.End_Command)
        Me.Controls.Add(Me.logout_Command)
        Me.Controls.Add(Me.login_Command)
        Me.Controls.Add(Me.help_Command)
        Me.Controls.Add(Me.SSTab1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(2, 21)
        Me.MaximizeBox = False
        Me.Name = "deal_Form"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "株てくおーと（自動売買）"
        Me.License_Frame.ResumeLayout(False)
        Me.License_Frame.PerformLayout()
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me._SSTab1_TabPage0.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.DealType_Frame.ResumeLayout(False)
        Me.deal_Frame.ResumeLayout(False)
        Me.deal_Frame.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Futures_Frame.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame10.ResumeLayout(False)
        Me.Frame9.ResumeLayout(False)
        Me.Frame8.ResumeLayout(False)
        Me.Frame7.ResumeLayout(False)
        Me.Frame5.ResumeLayout(False)
        Me.Frame5.PerformLayout()
        Me.Frame4.ResumeLayout(False)
        Me.Frame4.PerformLayout()
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me._SSTab1_TabPage1.PerformLayout()
        Me.Frame11.ResumeLayout(False)
        Me.Frame12.ResumeLayout(False)
        Me.deal2_Frame.ResumeLayout(False)
        Me.deal2_Frame.PerformLayout()
        Me.Frame25.ResumeLayout(False)
        Me.Futures2_Frame.ResumeLayout(False)
        Me.Frame18.ResumeLayout(False)
        Me.Frame18.PerformLayout()
        Me.Frame24.ResumeLayout(False)
        Me.Frame24.PerformLayout()
        Me.Frame23.ResumeLayout(False)
        Me.Frame23.PerformLayout()
        Me.Frame22.ResumeLayout(False)
        Me.Frame21.ResumeLayout(False)
        Me.Frame20.ResumeLayout(False)
        Me.Frame19.ResumeLayout(False)
        Me.positionlist_Frame.ResumeLayout(False)
        CType(Me.MSFlexGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage2.ResumeLayout(False)
        Me.Frame13.ResumeLayout(False)
        Me.Frame13.PerformLayout()
        Me.Frame14.ResumeLayout(False)
        CType(Me.MSFlexGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.Mail_Frame.ResumeLayout(False)
        Me.Mail_Frame.PerformLayout()
        Me.Frame15.ResumeLayout(False)
        Me.Frame15.PerformLayout()
        Me.Agent_Frame.ResumeLayout(False)
        Me.Agent_Frame.PerformLayout()
        Me._SSTab1_TabPage4.ResumeLayout(False)
        Me._SSTab1_TabPage4.PerformLayout()
        Me.AutoVerbMenu.ResumeLayout(False)
        Me.oHttpResponseFrame.ResumeLayout(False)
        CType(Me.Company_Option, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Deal2_Option, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DealPassWord_Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Deal_Option, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Futures2_Option, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Futures_Option, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LoginId_Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LoginPassWord_Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.accountCd2_Option, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.accountCd_Option, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.kai2_Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.kai_Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.kakaku2_Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.kakaku_Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.kehaine2_Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.kehaine_Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.marketCd2_Option, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.marketCd_Option, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.marketOrderKbn2_Option, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.marketOrderKbn_Option, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mgnMaturityCd2_Option, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mgnMaturityCd_Option, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.oHttpResponse_Option, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.oHttpResponse_RichTextBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tradeType_Option, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uri2_Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uri_Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
