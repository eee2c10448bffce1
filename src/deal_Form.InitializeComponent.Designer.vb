Partial Class deal_Form
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Limit_Label = New System.Windows.Forms.Label
		Me.Mail_Port_Label = New System.Windows.Forms.Label
		Me._Futures_Option_0 = New System.Windows.Forms.RadioButton
		Me.License_Frame = New System.Windows.Forms.GroupBox
		Me.user_Text = New System.Windows.Forms.TextBox
		Me.help_Command = New System.Windows.Forms.Button
		Me.End_Command = New System.Windows.Forms.Button
		Me.Timer1 = New System.Windows.Forms.Timer(components)
		Me.logout_Command = New System.Windows.Forms.Button
		Me.SSTab1 = New System.Windows.Forms.TabControl
		Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage
		Me.NewOrderDateTime_Label = New System.Windows.Forms.Label
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.DealType_Frame = New System.Windows.Forms.GroupBox
		Me._Deal_Option_2 = New System.Windows.Forms.RadioButton
		Me._Deal_Option_1 = New System.Windows.Forms.RadioButton
		Me._Deal_Option_0 = New System.Windows.Forms.RadioButton
		Me.search_Command = New System.Windows.Forms.Button
		Me.meigara_search_code_Text = New System.Windows.Forms.TextBox
		Me._Label1_0 = New System.Windows.Forms.Label
		Me.deal_Frame = New System.Windows.Forms.GroupBox
		Me.Frame3 = New System.Windows.Forms.GroupBox
		Me._marketCd_Option_0 = New System.Windows.Forms.RadioButton
		Me._marketCd_Option_1 = New System.Windows.Forms.RadioButton
		Me._marketCd_Option_2 = New System.Windows.Forms.RadioButton
		Me._marketCd_Option_3 = New System.Windows.Forms.RadioButton
		Me.Futures_Frame = New System.Windows.Forms.GroupBox
		Me.OrderMarket_Combo = New System.Windows.Forms.ComboBox
		Me._Futures_Option_1 = New System.Windows.Forms.RadioButton
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me._kai_Text_15 = New System.Windows.Forms.TextBox
		Me._kai_Text_14 = New System.Windows.Forms.TextBox
		Me._kai_Text_13 = New System.Windows.Forms.TextBox
		Me._kai_Text_12 = New System.Windows.Forms.TextBox
		Me._kai_Text_11 = New System.Windows.Forms.TextBox
		Me._kai_Text_10 = New System.Windows.Forms.TextBox
		Me._kehaine_Text_15 = New System.Windows.Forms.TextBox
		Me._kehaine_Text_14 = New System.Windows.Forms.TextBox
		Me._kehaine_Text_13 = New System.Windows.Forms.TextBox
		Me._kehaine_Text_12 = New System.Windows.Forms.TextBox
		Me._kehaine_Text_11 = New System.Windows.Forms.TextBox
		Me._kehaine_Text_10 = New System.Windows.Forms.TextBox
		Me._uri_Text_15 = New System.Windows.Forms.TextBox
		Me._uri_Text_14 = New System.Windows.Forms.TextBox
		Me._uri_Text_13 = New System.Windows.Forms.TextBox
		Me._uri_Text_12 = New System.Windows.Forms.TextBox
		Me._uri_Text_11 = New System.Windows.Forms.TextBox
		Me._uri_Text_10 = New System.Windows.Forms.TextBox
		Me._uri_Text_9 = New System.Windows.Forms.TextBox
		Me._uri_Text_8 = New System.Windows.Forms.TextBox
		Me._uri_Text_7 = New System.Windows.Forms.TextBox
		Me._uri_Text_6 = New System.Windows.Forms.TextBox
		Me._uri_Text_5 = New System.Windows.Forms.TextBox
		Me._kai_Text_9 = New System.Windows.Forms.TextBox
		Me._kai_Text_8 = New System.Windows.Forms.TextBox
		Me._kai_Text_7 = New System.Windows.Forms.TextBox
		Me._kai_Text_6 = New System.Windows.Forms.TextBox
		Me._kai_Text_5 = New System.Windows.Forms.TextBox
		Me._uri_Text_4 = New System.Windows.Forms.TextBox
		Me._uri_Text_3 = New System.Windows.Forms.TextBox
		Me._uri_Text_2 = New System.Windows.Forms.TextBox
		Me._uri_Text_1 = New System.Windows.Forms.TextBox
		Me._uri_Text_0 = New System.Windows.Forms.TextBox
		Me._kai_Text_4 = New System.Windows.Forms.TextBox
		Me._kai_Text_3 = New System.Windows.Forms.TextBox
		Me._kai_Text_2 = New System.Windows.Forms.TextBox
		Me._kai_Text_1 = New System.Windows.Forms.TextBox
		Me._kai_Text_0 = New System.Windows.Forms.TextBox
		Me._kehaine_Text_9 = New System.Windows.Forms.TextBox
		Me._kehaine_Text_8 = New System.Windows.Forms.TextBox
		Me._kehaine_Text_7 = New System.Windows.Forms.TextBox
		Me._kehaine_Text_6 = New System.Windows.Forms.TextBox
		Me._kehaine_Text_5 = New System.Windows.Forms.TextBox
		Me._kehaine_Text_4 = New System.Windows.Forms.TextBox
		Me._kehaine_Text_3 = New System.Windows.Forms.TextBox
		Me._kehaine_Text_2 = New System.Windows.Forms.TextBox
		Me._kehaine_Text_1 = New System.Windows.Forms.TextBox
		Me._kehaine_Text_0 = New System.Windows.Forms.TextBox
		Me._Label1_13 = New System.Windows.Forms.Label
		Me._Label1_12 = New System.Windows.Forms.Label
		Me._Label1_11 = New System.Windows.Forms.Label
		Me._kakaku_Text_5 = New System.Windows.Forms.TextBox
		Me._kakaku_Text_4 = New System.Windows.Forms.TextBox
		Me._kakaku_Text_3 = New System.Windows.Forms.TextBox
		Me._kakaku_Text_2 = New System.Windows.Forms.TextBox
		Me._kakaku_Text_1 = New System.Windows.Forms.TextBox
		Me._kakaku_Text_0 = New System.Windows.Forms.TextBox
		Me.Frame10 = New System.Windows.Forms.GroupBox
		Me._accountCd_Option_1 = New System.Windows.Forms.RadioButton
		Me._accountCd_Option_0 = New System.Windows.Forms.RadioButton
		Me.Frame9 = New System.Windows.Forms.GroupBox
		Me.execCondCd_Combo = New System.Windows.Forms.ComboBox
		Me.Frame8 = New System.Windows.Forms.GroupBox
		Me._mgnMaturityCd_Option_1 = New System.Windows.Forms.RadioButton
		Me._mgnMaturityCd_Option_0 = New System.Windows.Forms.RadioButton
		Me.Frame7 = New System.Windows.Forms.GroupBox
		Me._tradeType_Option_1 = New System.Windows.Forms.RadioButton
		Me._tradeType_Option_0 = New System.Windows.Forms.RadioButton
		Me.Frame5 = New System.Windows.Forms.GroupBox
		Me.wmarketOrderPrice_Text = New System.Windows.Forms.TextBox
		Me.refresh_Command = New System.Windows.Forms.Button
		Me.dde_Command = New System.Windows.Forms.Button
		Me.marketOrderPrice_Text = New System.Windows.Forms.TextBox
		Me._marketOrderKbn_Option_1 = New System.Windows.Forms.RadioButton
		Me._marketOrderKbn_Option_0 = New System.Windows.Forms.RadioButton
		Me.yoryoku_Label = New System.Windows.Forms.Label
		Me.yoryoku_LabelLabel = New System.Windows.Forms.Label
		Me._Label1_10 = New System.Windows.Forms.Label
		Me.nehaba_Label = New System.Windows.Forms.Label
		Me._Label1_3 = New System.Windows.Forms.Label
		Me.Frame4 = New System.Windows.Forms.GroupBox
		Me.orderValue_Text = New System.Windows.Forms.TextBox
		Me.tangen_Label = New System.Windows.Forms.Label
		Me._Label1_2 = New System.Windows.Forms.Label
		Me._Label1_1 = New System.Windows.Forms.Label
		Me._Label1_9 = New System.Windows.Forms.Label
		Me._Label1_8 = New System.Windows.Forms.Label
		Me._Label1_7 = New System.Windows.Forms.Label
		Me._Label1_6 = New System.Windows.Forms.Label
		Me._Label1_5 = New System.Windows.Forms.Label
		Me._Label1_4 = New System.Windows.Forms.Label
		Me.meigaramei = New System.Windows.Forms.Label
		Me.meigara_code = New System.Windows.Forms.Label
		Me.oder_Command = New System.Windows.Forms.Button
		Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage
		Me.PositionOrderDateTime_Label = New System.Windows.Forms.Label
		Me.Frame11 = New System.Windows.Forms.GroupBox
		Me.search2_Command = New System.Windows.Forms.Button
		Me.Frame12 = New System.Windows.Forms.GroupBox
		Me._Deal2_Option_1 = New System.Windows.Forms.RadioButton
		Me._Deal2_Option_3 = New System.Windows.Forms.RadioButton
		Me._Deal2_Option_2 = New System.Windows.Forms.RadioButton
		Me._Deal2_Option_0 = New System.Windows.Forms.RadioButton
		Me.accountCd2_Combo = New System.Windows.Forms.ComboBox
		Me._Label1_14 = New System.Windows.Forms.Label
		Me.oder2_Command = New System.Windows.Forms.Button
		Me.deal2_Frame = New System.Windows.Forms.GroupBox
		Me.Frame25 = New System.Windows.Forms.GroupBox
		Me._marketCd2_Option_3 = New System.Windows.Forms.RadioButton
		Me._marketCd2_Option_2 = New System.Windows.Forms.RadioButton
		Me._marketCd2_Option_1 = New System.Windows.Forms.RadioButton
		Me._marketCd2_Option_0 = New System.Windows.Forms.RadioButton
		Me.Futures2_Frame = New System.Windows.Forms.GroupBox
		Me._Futures2_Option_0 = New System.Windows.Forms.RadioButton
		Me._Futures2_Option_1 = New System.Windows.Forms.RadioButton
		Me.Frame18 = New System.Windows.Forms.GroupBox
		Me._kai2_Text_15 = New System.Windows.Forms.TextBox
		Me._kai2_Text_14 = New System.Windows.Forms.TextBox
		Me._kai2_Text_13 = New System.Windows.Forms.TextBox
		Me._kai2_Text_12 = New System.Windows.Forms.TextBox
		Me._kai2_Text_11 = New System.Windows.Forms.TextBox
		Me._kai2_Text_10 = New System.Windows.Forms.TextBox
		Me._kehaine2_Text_15 = New System.Windows.Forms.TextBox
		Me._kehaine2_Text_14 = New System.Windows.Forms.TextBox
		Me._kehaine2_Text_13 = New System.Windows.Forms.TextBox
		Me._kehaine2_Text_12 = New System.Windows.Forms.TextBox
		Me._kehaine2_Text_11 = New System.Windows.Forms.TextBox
		Me._kehaine2_Text_10 = New System.Windows.Forms.TextBox
		Me._uri2_Text_15 = New System.Windows.Forms.TextBox
		Me._uri2_Text_14 = New System.Windows.Forms.TextBox
		Me._uri2_Text_13 = New System.Windows.Forms.TextBox
		Me._uri2_Text_12 = New System.Windows.Forms.TextBox
		Me._uri2_Text_11 = New System.Windows.Forms.TextBox
		Me._uri2_Text_10 = New System.Windows.Forms.TextBox
		Me._uri2_Text_9 = New System.Windows.Forms.TextBox
		Me._uri2_Text_8 = New System.Windows.Forms.TextBox
		Me._uri2_Text_7 = New System.Windows.Forms.TextBox
		Me._uri2_Text_6 = New System.Windows.Forms.TextBox
		Me._uri2_Text_5 = New System.Windows.Forms.TextBox
		Me._kai2_Text_9 = New System.Windows.Forms.TextBox
		Me._kai2_Text_8 = New System.Windows.Forms.TextBox
		Me._kai2_Text_7 = New System.Windows.Forms.TextBox
		Me._kai2_Text_6 = New System.Windows.Forms.TextBox
		Me._kai2_Text_5 = New System.Windows.Forms.TextBox
		Me._uri2_Text_4 = New System.Windows.Forms.TextBox
		Me._uri2_Text_3 = New System.Windows.Forms.TextBox
		Me._uri2_Text_2 = New System.Windows.Forms.TextBox
		Me._uri2_Text_1 = New System.Windows.Forms.TextBox
		Me._uri2_Text_0 = New System.Windows.Forms.TextBox
		Me._kai2_Text_4 = New System.Windows.Forms.TextBox
		Me._kai2_Text_3 = New System.Windows.Forms.TextBox
		Me._kai2_Text_2 = New System.Windows.Forms.TextBox
		Me._kai2_Text_1 = New System.Windows.Forms.TextBox
		Me._kai2_Text_0 = New System.Windows.Forms.TextBox
		Me._kehaine2_Text_9 = New System.Windows.Forms.TextBox
		Me._kehaine2_Text_8 = New System.Windows.Forms.TextBox
		Me._kehaine2_Text_7 = New System.Windows.Forms.TextBox
		Me._kehaine2_Text_6 = New System.Windows.Forms.TextBox
		Me._kehaine2_Text_5 = New System.Windows.Forms.TextBox
		Me._kehaine2_Text_4 = New System.Windows.Forms.TextBox
		Me._kehaine2_Text_3 = New System.Windows.Forms.TextBox
		Me._kehaine2_Text_2 = New System.Windows.Forms.TextBox
		Me._kehaine2_Text_1 = New System.Windows.Forms.TextBox
		Me._kehaine2_Text_0 = New System.Windows.Forms.TextBox
		Me._Label1_23 = New System.Windows.Forms.Label
		Me._Label1_24 = New System.Windows.Forms.Label
		Me._Label1_25 = New System.Windows.Forms.Label
		Me.Frame24 = New System.Windows.Forms.GroupBox
		Me.orderValue2_Text = New System.Windows.Forms.TextBox
		Me.orderWaitValue2_Label = New System.Windows.Forms.Label
		Me.stockValue2_Label = New System.Windows.Forms.Label
		Me.stockorderWaitValue2_Label = New System.Windows.Forms.Label
		Me._Label1_29 = New System.Windows.Forms.Label
		Me._Label1_28 = New System.Windows.Forms.Label
		Me.tangen2_Label = New System.Windows.Forms.Label
		Me.Frame23 = New System.Windows.Forms.GroupBox
		Me.wmarketOrderPrice2_Text = New System.Windows.Forms.TextBox
		Me.refresh2_Command = New System.Windows.Forms.Button
		Me.dde2_Command = New System.Windows.Forms.Button
		Me._marketOrderKbn2_Option_0 = New System.Windows.Forms.RadioButton
		Me._marketOrderKbn2_Option_1 = New System.Windows.Forms.RadioButton
		Me.marketOrderPrice2_Text = New System.Windows.Forms.TextBox
		Me._Label1_27 = New System.Windows.Forms.Label
		Me.nehaba2_Label = New System.Windows.Forms.Label
		Me._Label1_26 = New System.Windows.Forms.Label
		Me.Frame22 = New System.Windows.Forms.GroupBox
		Me.OderDay2_Combo = New System.Windows.Forms.ComboBox
		Me.OderDay2_Label = New System.Windows.Forms.Label
		Me.tradeType2_Label = New System.Windows.Forms.Label
		Me.Frame21 = New System.Windows.Forms.GroupBox
		Me._mgnMaturityCd2_Option_0 = New System.Windows.Forms.RadioButton
		Me._mgnMaturityCd2_Option_1 = New System.Windows.Forms.RadioButton
		Me.Frame20 = New System.Windows.Forms.GroupBox
		Me.execCondCd2_Combo = New System.Windows.Forms.ComboBox
		Me.Frame19 = New System.Windows.Forms.GroupBox
		Me._accountCd2_Option_0 = New System.Windows.Forms.RadioButton
		Me._accountCd2_Option_1 = New System.Windows.Forms.RadioButton
		Me._kakaku2_Text_0 = New System.Windows.Forms.TextBox
		Me._kakaku2_Text_1 = New System.Windows.Forms.TextBox
		Me._kakaku2_Text_2 = New System.Windows.Forms.TextBox
		Me._kakaku2_Text_3 = New System.Windows.Forms.TextBox
		Me._kakaku2_Text_4 = New System.Windows.Forms.TextBox
		Me._kakaku2_Text_5 = New System.Windows.Forms.TextBox
		Me.meigara_code2 = New System.Windows.Forms.Label
		Me.meigaramei2 = New System.Windows.Forms.Label
		Me._Label1_35 = New System.Windows.Forms.Label
		Me._Label1_34 = New System.Windows.Forms.Label
		Me._Label1_33 = New System.Windows.Forms.Label
		Me._Label1_32 = New System.Windows.Forms.Label
		Me._Label1_31 = New System.Windows.Forms.Label
		Me._Label1_30 = New System.Windows.Forms.Label
		Me.positionlist_Frame = New System.Windows.Forms.GroupBox
		Me.VScroll2 = New System.Windows.Forms.VScrollBar
		Me.MSFlexGrid2 = New AxMSFlexGridLib.AxMSFlexGrid
		Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage
		Me.Frame13 = New System.Windows.Forms.GroupBox
		Me.Sort34_Combo = New System.Windows.Forms.ComboBox
		Me.Deal34_Combo = New System.Windows.Forms.ComboBox
		Me.Ft_Check = New System.Windows.Forms.CheckBox
		Me.Status3_Combo = New System.Windows.Forms.ComboBox
		Me.Deal3_Combo = New System.Windows.Forms.ComboBox
		Me.meigara_search_code3_Text = New System.Windows.Forms.TextBox
		Me.Sort3_Combo = New System.Windows.Forms.ComboBox
		Me.Period3_Combo = New System.Windows.Forms.ComboBox
		Me.search3_Command = New System.Windows.Forms.Button
		Me.accountCd3_Combo = New System.Windows.Forms.ComboBox
		Me._Label1_36 = New System.Windows.Forms.Label
		Me._Label1_18 = New System.Windows.Forms.Label
		Me._Label1_19 = New System.Windows.Forms.Label
		Me._Label1_17 = New System.Windows.Forms.Label
		Me._Label1_16 = New System.Windows.Forms.Label
		Me._Label1_15 = New System.Windows.Forms.Label
		Me.Frame14 = New System.Windows.Forms.GroupBox
		Me.VScroll1 = New System.Windows.Forms.VScrollBar
		Me.MSFlexGrid1 = New AxMSFlexGridLib.AxMSFlexGrid
		Me._SSTab1_TabPage3 = New System.Windows.Forms.TabPage
		Me.GroupBox4 = New System.Windows.Forms.GroupBox
		Me.Mail_Send_Button = New System.Windows.Forms.Button
		Me.ErrorComboBox = New System.Windows.Forms.ComboBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.TrackBar1 = New System.Windows.Forms.TrackBar
		Me.OperatorComboBox = New System.Windows.Forms.ComboBox
		Me.TargetPriceTextBox = New System.Windows.Forms.TextBox
		Me.CurrentPriceLabel = New System.Windows.Forms.Label
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.DDE_RadioButton2 = New System.Windows.Forms.RadioButton
		Me.DDE_RadioButton1 = New System.Windows.Forms.RadioButton
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.getButton = New System.Windows.Forms.Button
		Me.hostBox = New System.Windows.Forms.ComboBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.Mail_Frame = New System.Windows.Forms.GroupBox
		Me.Mail_Pass_TextBox = New System.Windows.Forms.TextBox
		Me.Mail_Login_TextBox = New System.Windows.Forms.TextBox
		Me.Mail_Pass_Label = New System.Windows.Forms.Label
		Me.Mail_Login_Label = New System.Windows.Forms.Label
		Me.Mail_Port_TextBox = New System.Windows.Forms.TextBox
		Me.Mail_Receive_TextBox = New System.Windows.Forms.TextBox
		Me.Mail_Send_TextBox = New System.Windows.Forms.TextBox
		Me.Mail_Server_TextBox = New System.Windows.Forms.TextBox
		Me.Mail_Receive_Label = New System.Windows.Forms.Label
		Me.Mail_Send_Label = New System.Windows.Forms.Label
		Me.Mail_Server_Label = New System.Windows.Forms.Label
		Me.Frame15 = New System.Windows.Forms.GroupBox
		Me.Login_Button2 = New System.Windows.Forms.Button
		Me.CorporateReport_Button = New System.Windows.Forms.Button
		Me._DealPassWord_Text_3 = New System.Windows.Forms.TextBox
		Me._LoginPassWord_Text_3 = New System.Windows.Forms.TextBox
		Me._LoginId_Text_3 = New System.Windows.Forms.TextBox
		Me._Company_Option_3 = New System.Windows.Forms.RadioButton
		Me._Company_Option_1 = New System.Windows.Forms.RadioButton
		Me._Company_Option_2 = New System.Windows.Forms.RadioButton
		Me._DealPassWord_Text_2 = New System.Windows.Forms.TextBox
		Me._LoginPassWord_Text_2 = New System.Windows.Forms.TextBox
		Me._LoginId_Text_2 = New System.Windows.Forms.TextBox
		Me._DealPassWord_Text_1 = New System.Windows.Forms.TextBox
		Me._LoginPassWord_Text_1 = New System.Windows.Forms.TextBox
		Me._LoginId_Text_1 = New System.Windows.Forms.TextBox
		Me._Company_Option_0 = New System.Windows.Forms.RadioButton
		Me._DealPassWord_Text_0 = New System.Windows.Forms.TextBox
		Me._LoginPassWord_Text_0 = New System.Windows.Forms.TextBox
		Me._LoginId_Text_0 = New System.Windows.Forms.TextBox
		Me._Label1_22 = New System.Windows.Forms.Label
		Me._Label1_21 = New System.Windows.Forms.Label
		Me._Label1_20 = New System.Windows.Forms.Label
		Me.Agent_Frame = New System.Windows.Forms.GroupBox
		Me.Agent_Command = New System.Windows.Forms.Button
		Me.Agent_Text = New System.Windows.Forms.TextBox
		Me._SSTab1_TabPage4 = New System.Windows.Forms.TabPage
		Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker
		Me._oHttpResponse_RichTextBox_1 = New System.Windows.Forms.RichTextBox
		Me.AutoVerbMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.Undo = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
		Me.Cut = New System.Windows.Forms.ToolStripMenuItem
		Me.Copy = New System.Windows.Forms.ToolStripMenuItem
		Me.Paste = New System.Windows.Forms.ToolStripMenuItem
		Me.Delete = New System.Windows.Forms.ToolStripMenuItem
		Me.SelectAll = New System.Windows.Forms.ToolStripMenuItem
		Me._oHttpResponse_RichTextBox_2 = New System.Windows.Forms.RichTextBox
		Me._oHttpResponse_RichTextBox_0 = New System.Windows.Forms.RichTextBox
		Me.evaluation_Command = New System.Windows.Forms.Button
		Me.InputAnalysis_Command = New System.Windows.Forms.Button
		Me.testfile_Text = New System.Windows.Forms.TextBox
		Me.oHttpResponseFrame = New System.Windows.Forms.GroupBox
		Me._oHttpResponse_Option_2 = New System.Windows.Forms.RadioButton
		Me.oHttpResponse_Command = New System.Windows.Forms.Button
		Me._oHttpResponse_Option_1 = New System.Windows.Forms.RadioButton
		Me._oHttpResponse_Option_0 = New System.Windows.Forms.RadioButton
		Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
		Me.login_Command = New System.Windows.Forms.Button
		Me.Company_Option = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.Deal2_Option = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.DealPassWord_Text = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.Deal_Option = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.Futures2_Option = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.Futures_Option = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.LoginId_Text = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.LoginPassWord_Text = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.accountCd2_Option = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.accountCd_Option = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.kai2_Text = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.kai_Text = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.kakaku2_Text = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.kakaku_Text = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.kehaine2_Text = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.kehaine_Text = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.marketCd2_Option = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.marketCd_Option = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.marketOrderKbn2_Option = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.marketOrderKbn_Option = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.mgnMaturityCd2_Option = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.mgnMaturityCd_Option = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.oHttpResponse_Option = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.oHttpResponse_RichTextBox = New Microsoft.VisualBasic.Compatibility.VB6.RichTextBoxArray(Me.components)
		Me.tradeType_Option = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.uri2_Text = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.uri_Text = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
		Me.StatusBar1 = New AxComctlLib.AxStatusBar
		Me.License_Frame.SuspendLayout()
		Me.SSTab1.SuspendLayout()
		Me._SSTab1_TabPage0.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.DealType_Frame.SuspendLayout()
		Me.deal_Frame.SuspendLayout()
		Me.Frame3.SuspendLayout()
		Me.Futures_Frame.SuspendLayout()
		Me.Frame2.SuspendLayout()
		Me.Frame10.SuspendLayout()
		Me.Frame9.SuspendLayout()
		Me.Frame8.SuspendLayout()
		Me.Frame7.SuspendLayout()
		Me.Frame5.SuspendLayout()
		Me.Frame4.SuspendLayout()
		Me._SSTab1_TabPage1.SuspendLayout()
		Me.Frame11.SuspendLayout()
		Me.Frame12.SuspendLayout()
		Me.deal2_Frame.SuspendLayout()
		Me.Frame25.SuspendLayout()
		Me.Futures2_Frame.SuspendLayout()
		Me.Frame18.SuspendLayout()
		Me.Frame24.SuspendLayout()
		Me.Frame23.SuspendLayout()
		Me.Frame22.SuspendLayout()
		Me.Frame21.SuspendLayout()
		Me.Frame20.SuspendLayout()
		Me.Frame19.SuspendLayout()
		Me.positionlist_Frame.SuspendLayout()
		CType(Me.MSFlexGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._SSTab1_TabPage2.SuspendLayout()
		Me.Frame13.SuspendLayout()
		Me.Frame14.SuspendLayout()
		CType(Me.MSFlexGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._SSTab1_TabPage3.SuspendLayout()
		Me.GroupBox4.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.Mail_Frame.SuspendLayout()
		Me.Frame15.SuspendLayout()
		Me.Agent_Frame.SuspendLayout()
		Me._SSTab1_TabPage4.SuspendLayout()
		Me.AutoVerbMenu.SuspendLayout()
		Me.oHttpResponseFrame.SuspendLayout()
		CType(Me.Company_Option, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Deal2_Option, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.DealPassWord_Text, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Deal_Option, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Futures2_Option, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Futures_Option, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LoginId_Text, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LoginPassWord_Text, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.accountCd2_Option, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.accountCd_Option, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.kai2_Text, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.kai_Text, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.kakaku2_Text, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.kakaku_Text, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.kehaine2_Text, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.kehaine_Text, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.marketCd2_Option, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.marketCd_Option, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.marketOrderKbn2_Option, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.marketOrderKbn_Option, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mgnMaturityCd2_Option, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mgnMaturityCd_Option, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.oHttpResponse_Option, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.oHttpResponse_RichTextBox, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.tradeType_Option, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.uri2_Text, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.uri_Text, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Limit_Label
		'
		Me.Limit_Label.BackColor = System.Drawing.SystemColors.Control
		Me.Limit_Label.Cursor = System.Windows.Forms.Cursors.Default
		Me.Limit_Label.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Limit_Label.Location = New System.Drawing.Point(8, 48)
		Me.Limit_Label.Name = "Limit_Label"
		Me.Limit_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Limit_Label.Size = New System.Drawing.Size(209, 17)
		Me.Limit_Label.TabIndex = 209
		Me.Limit_Label.Text = "期限："
		Me.ToolTip1.SetToolTip(Me.Limit_Label, "この場所をＳＨＩＦＴ＋ＣＴＲＬ＋右マウスクリックすると、パスワードが入力できます。")
		'
		'Mail_Port_Label
		'
		Me.Mail_Port_Label.Location = New System.Drawing.Point(310, 24)
		Me.Mail_Port_Label.Name = "Mail_Port_Label"
		Me.Mail_Port_Label.Size = New System.Drawing.Size(71, 19)
		Me.Mail_Port_Label.TabIndex = 3
		Me.Mail_Port_Label.Text = "ポート番号"
		Me.ToolTip1.SetToolTip(Me.Mail_Port_Label, "標準：２５、Port25ブロック：５８７、メール抑止：０")
		'
		'_Futures_Option_0
		'
		Me._Futures_Option_0.BackColor = System.Drawing.SystemColors.Control
		Me._Futures_Option_0.Checked = True
		Me._Futures_Option_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Futures_Option_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Futures_Option.SetIndex(Me._Futures_Option_0, CType(0, Short))
		Me._Futures_Option_0.Location = New System.Drawing.Point(16, 16)
		Me._Futures_Option_0.Name = "_Futures_Option_0"
		Me._Futures_Option_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Futures_Option_0.Size = New System.Drawing.Size(105, 17)
		Me._Futures_Option_0.TabIndex = 228
		Me._Futures_Option_0.TabStop = True
		Me._Futures_Option_0.Text = "先物期近"
		Me.ToolTip1.SetToolTip(Me._Futures_Option_0, "Shift+Ctrl+右マウスクリックでマンスリー限月の扱いを選択")
		Me._Futures_Option_0.UseVisualStyleBackColor = False
		'
		'License_Frame
		'
		Me.License_Frame.BackColor = System.Drawing.SystemColors.Control
		Me.License_Frame.Controls.Add(Me.user_Text)
		Me.License_Frame.Controls.Add(Me.Limit_Label)
		Me.License_Frame.ForeColor = System.Drawing.SystemColors.ControlText
		Me.License_Frame.Location = New System.Drawing.Point(17, 16)
		Me.License_Frame.Name = "License_Frame"
		Me.License_Frame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.License_Frame.Size = New System.Drawing.Size(225, 73)
		Me.License_Frame.TabIndex = 207
		Me.License_Frame.TabStop = False
		Me.License_Frame.Text = "ライセンス情報（ユーザ識別情報）"
		'
		'user_Text
		'
		Me.user_Text.AcceptsReturn = True
		Me.user_Text.BackColor = System.Drawing.SystemColors.Window
		Me.user_Text.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.user_Text.ForeColor = System.Drawing.SystemColors.WindowText
		Me.user_Text.Location = New System.Drawing.Point(8, 24)
		Me.user_Text.MaxLength = 0
		Me.user_Text.Name = "user_Text"
		Me.user_Text.ReadOnly = True
		Me.user_Text.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.user_Text.Size = New System.Drawing.Size(209, 19)
		Me.user_Text.TabIndex = 208
		'
		'help_Command
		'
		Me.help_Command.BackColor = System.Drawing.SystemColors.Control
		Me.help_Command.Cursor = System.Windows.Forms.Cursors.Default
		Me.help_Command.ForeColor = System.Drawing.SystemColors.ControlText
		Me.help_Command.Location = New System.Drawing.Point(440, 629)
		Me.help_Command.Name = "help_Command"
		Me.help_Command.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.help_Command.Size = New System.Drawing.Size(73, 25)
		Me.help_Command.TabIndex = 210
		Me.help_Command.Text = "ヘルプ"
		Me.help_Command.UseVisualStyleBackColor = False
		'
		'End_Command
		'
		Me.End_Command.BackColor = System.Drawing.SystemColors.Control
		Me.End_Command.Cursor = System.Windows.Forms.Cursors.Default
		Me.End_Command.ForeColor = System.Drawing.SystemColors.ControlText
		Me.End_Command.Location = New System.Drawing.Point(361, 629)
		Me.End_Command.Name = "End_Command"
		Me.End_Command.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.End_Command.Size = New System.Drawing.Size(73, 25)
		Me.End_Command.TabIndex = 206
		Me.End_Command.Text = "終了"
		Me.End_Command.UseVisualStyleBackColor = False
		'
		'Timer1
		'
		Me.Timer1.Interval = 1000
		'
		'logout_Command
		'
		Me.logout_Command.BackColor = System.Drawing.SystemColors.Control
		Me.logout_Command.Cursor = System.Windows.Forms.Cursors.Default
		Me.logout_Command.Enabled = False
		Me.logout_Command.ForeColor = System.Drawing.SystemColors.ControlText
		Me.logout_Command.Location = New System.Drawing.Point(202, 629)
		Me.logout_Command.Name = "logout_Command"
		Me.logout_Command.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.logout_Command.Size = New System.Drawing.Size(73, 25)
		Me.logout_Command.TabIndex = 51
		Me.logout_Command.Text = "ログアウト"
		Me.logout_Command.UseVisualStyleBackColor = False
		'
		'SSTab1
		'
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage3)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage4)
		Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
		Me.SSTab1.Location = New System.Drawing.Point(4, 16)
		Me.SSTab1.Name = "SSTab1"
		Me.SSTab1.SelectedIndex = 0
		Me.SSTab1.Size = New System.Drawing.Size(513, 607)
		Me.SSTab1.TabIndex = 1
		'
		'_SSTab1_TabPage0
		'
		Me._SSTab1_TabPage0.BackColor = System.Drawing.SystemColors.Control
		Me._SSTab1_TabPage0.Controls.Add(Me.NewOrderDateTime_Label)
		Me._SSTab1_TabPage0.Controls.Add(Me.Frame1)
		Me._SSTab1_TabPage0.Controls.Add(Me.deal_Frame)
		Me._SSTab1_TabPage0.Controls.Add(Me.oder_Command)
		Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
		Me._SSTab1_TabPage0.Size = New System.Drawing.Size(505, 581)
		Me._SSTab1_TabPage0.TabIndex = 0
		Me._SSTab1_TabPage0.Text = "新規注文"
		'
		'NewOrderDateTime_Label
		'
		Me.NewOrderDateTime_Label.AutoSize = True
		Me.NewOrderDateTime_Label.Location = New System.Drawing.Point(30, 559)
		Me.NewOrderDateTime_Label.Name = "NewOrderDateTime_Label"
		Me.NewOrderDateTime_Label.Size = New System.Drawing.Size(91, 12)
		Me.NewOrderDateTime_Label.TabIndex = 51
		Me.NewOrderDateTime_Label.Text = "新規注文日時 ： "
		Me.NewOrderDateTime_Label.Visible = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.DealType_Frame)
		Me.Frame1.Controls.Add(Me.search_Command)
		Me.Frame1.Controls.Add(Me.meigara_search_code_Text)
		Me.Frame1.Controls.Add(Me._Label1_0)
		Me.Frame1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(16, 16)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(472, 64)
		Me.Frame1.TabIndex = 2
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "銘柄検索"
		'
		'DealType_Frame
		'
		Me.DealType_Frame.BackColor = System.Drawing.SystemColors.Control
		Me.DealType_Frame.Controls.Add(Me._Deal_Option_2)
		Me.DealType_Frame.Controls.Add(Me._Deal_Option_1)
		Me.DealType_Frame.Controls.Add(Me._Deal_Option_0)
		Me.DealType_Frame.ForeColor = System.Drawing.SystemColors.ControlText
		Me.DealType_Frame.Location = New System.Drawing.Point(201, 17)
		Me.DealType_Frame.Name = "DealType_Frame"
		Me.DealType_Frame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DealType_Frame.Size = New System.Drawing.Size(265, 41)
		Me.DealType_Frame.TabIndex = 14
		Me.DealType_Frame.TabStop = False
		Me.DealType_Frame.Text = "取引種別"
		'
		'_Deal_Option_2
		'
		Me._Deal_Option_2.BackColor = System.Drawing.SystemColors.Control
		Me._Deal_Option_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Deal_Option_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Deal_Option.SetIndex(Me._Deal_Option_2, CType(2, Short))
		Me._Deal_Option_2.Location = New System.Drawing.Point(176, 16)
		Me._Deal_Option_2.Name = "_Deal_Option_2"
		Me._Deal_Option_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Deal_Option_2.Size = New System.Drawing.Size(73, 17)
		Me._Deal_Option_2.TabIndex = 225
		Me._Deal_Option_2.TabStop = True
		Me._Deal_Option_2.Text = "先物取引"
		Me._Deal_Option_2.UseVisualStyleBackColor = False
		'
		'_Deal_Option_1
		'
		Me._Deal_Option_1.BackColor = System.Drawing.SystemColors.Control
		Me._Deal_Option_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Deal_Option_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Deal_Option.SetIndex(Me._Deal_Option_1, CType(1, Short))
		Me._Deal_Option_1.Location = New System.Drawing.Point(96, 16)
		Me._Deal_Option_1.Name = "_Deal_Option_1"
		Me._Deal_Option_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Deal_Option_1.Size = New System.Drawing.Size(73, 17)
		Me._Deal_Option_1.TabIndex = 16
		Me._Deal_Option_1.TabStop = True
		Me._Deal_Option_1.Text = "信用取引"
		Me._Deal_Option_1.UseVisualStyleBackColor = False
		'
		'_Deal_Option_0
		'
		Me._Deal_Option_0.BackColor = System.Drawing.SystemColors.Control
		Me._Deal_Option_0.Checked = True
		Me._Deal_Option_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Deal_Option_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Deal_Option.SetIndex(Me._Deal_Option_0, CType(0, Short))
		Me._Deal_Option_0.Location = New System.Drawing.Point(16, 16)
		Me._Deal_Option_0.Name = "_Deal_Option_0"
		Me._Deal_Option_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Deal_Option_0.Size = New System.Drawing.Size(73, 17)
		Me._Deal_Option_0.TabIndex = 15
		Me._Deal_Option_0.TabStop = True
		Me._Deal_Option_0.Text = "現物取引"
		Me._Deal_Option_0.UseVisualStyleBackColor = False
		'
		'search_Command
		'
		Me.search_Command.BackColor = System.Drawing.SystemColors.Control
		Me.search_Command.Cursor = System.Windows.Forms.Cursors.Default
		Me.search_Command.Enabled = False
		Me.search_Command.ForeColor = System.Drawing.SystemColors.ControlText
		Me.search_Command.Location = New System.Drawing.Point(144, 32)
		Me.search_Command.Name = "search_Command"
		Me.search_Command.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.search_Command.Size = New System.Drawing.Size(49, 19)
		Me.search_Command.TabIndex = 5
		Me.search_Command.Text = "検索"
		Me.search_Command.UseVisualStyleBackColor = False
		'
		'meigara_search_code_Text
		'
		Me.meigara_search_code_Text.AcceptsReturn = True
		Me.meigara_search_code_Text.BackColor = System.Drawing.SystemColors.Window
		Me.meigara_search_code_Text.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.meigara_search_code_Text.ForeColor = System.Drawing.SystemColors.WindowText
		Me.meigara_search_code_Text.Location = New System.Drawing.Point(72, 32)
		Me.meigara_search_code_Text.MaxLength = 0
		Me.meigara_search_code_Text.Name = "meigara_search_code_Text"
		Me.meigara_search_code_Text.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.meigara_search_code_Text.Size = New System.Drawing.Size(65, 19)
		Me.meigara_search_code_Text.TabIndex = 3
		'
		'_Label1_0
		'
		Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_0, CType(0, Short))
		Me._Label1_0.Location = New System.Drawing.Point(8, 32)
		Me._Label1_0.Name = "_Label1_0"
		Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_0.Size = New System.Drawing.Size(65, 17)
		Me._Label1_0.TabIndex = 24
		Me._Label1_0.Text = "銘柄コード："
		'
		'deal_Frame
		'
		Me.deal_Frame.BackColor = System.Drawing.SystemColors.Control
		Me.deal_Frame.Controls.Add(Me.Frame3)
		Me.deal_Frame.Controls.Add(Me.Futures_Frame)
		Me.deal_Frame.Controls.Add(Me.Frame2)
		Me.deal_Frame.Controls.Add(Me._kakaku_Text_5)
		Me.deal_Frame.Controls.Add(Me._kakaku_Text_4)
		Me.deal_Frame.Controls.Add(Me._kakaku_Text_3)
		Me.deal_Frame.Controls.Add(Me._kakaku_Text_2)
		Me.deal_Frame.Controls.Add(Me._kakaku_Text_1)
		Me.deal_Frame.Controls.Add(Me._kakaku_Text_0)
		Me.deal_Frame.Controls.Add(Me.Frame10)
		Me.deal_Frame.Controls.Add(Me.Frame9)
		Me.deal_Frame.Controls.Add(Me.Frame8)
		Me.deal_Frame.Controls.Add(Me.Frame7)
		Me.deal_Frame.Controls.Add(Me.Frame5)
		Me.deal_Frame.Controls.Add(Me.Frame4)
		Me.deal_Frame.Controls.Add(Me._Label1_9)
		Me.deal_Frame.Controls.Add(Me._Label1_8)
		Me.deal_Frame.Controls.Add(Me._Label1_7)
		Me.deal_Frame.Controls.Add(Me._Label1_6)
		Me.deal_Frame.Controls.Add(Me._Label1_5)
		Me.deal_Frame.Controls.Add(Me._Label1_4)
		Me.deal_Frame.Controls.Add(Me.meigaramei)
		Me.deal_Frame.Controls.Add(Me.meigara_code)
		Me.deal_Frame.ForeColor = System.Drawing.SystemColors.ControlText
		Me.deal_Frame.Location = New System.Drawing.Point(16, 88)
		Me.deal_Frame.Name = "deal_Frame"
		Me.deal_Frame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.deal_Frame.Size = New System.Drawing.Size(472, 459)
		Me.deal_Frame.TabIndex = 4
		Me.deal_Frame.TabStop = False
		Me.deal_Frame.Text = "売買条件"
		'
		'Frame3
		'
		Me.Frame3.BackColor = System.Drawing.SystemColors.Control
		Me.Frame3.Controls.Add(Me._marketCd_Option_0)
		Me.Frame3.Controls.Add(Me._marketCd_Option_1)
		Me.Frame3.Controls.Add(Me._marketCd_Option_2)
		Me.Frame3.Controls.Add(Me._marketCd_Option_3)
		Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame3.Location = New System.Drawing.Point(199, 16)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(265, 41)
		Me.Frame3.TabIndex = 233
		Me.Frame3.TabStop = False
		Me.Frame3.Text = "市場区分"
		'
		'_marketCd_Option_0
		'
		Me._marketCd_Option_0.BackColor = System.Drawing.SystemColors.Control
		Me._marketCd_Option_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._marketCd_Option_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.marketCd_Option.SetIndex(Me._marketCd_Option_0, CType(0, Short))
		Me._marketCd_Option_0.Location = New System.Drawing.Point(16, 16)
		Me._marketCd_Option_0.Name = "_marketCd_Option_0"
		Me._marketCd_Option_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._marketCd_Option_0.Size = New System.Drawing.Size(57, 17)
		Me._marketCd_Option_0.TabIndex = 237
		Me._marketCd_Option_0.TabStop = True
		Me._marketCd_Option_0.Text = "東証"
		Me._marketCd_Option_0.UseVisualStyleBackColor = False
		'
		'_marketCd_Option_1
		'
		Me._marketCd_Option_1.BackColor = System.Drawing.SystemColors.Control
		Me._marketCd_Option_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._marketCd_Option_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.marketCd_Option.SetIndex(Me._marketCd_Option_1, CType(1, Short))
		Me._marketCd_Option_1.Location = New System.Drawing.Point(80, 16)
		Me._marketCd_Option_1.Name = "_marketCd_Option_1"
		Me._marketCd_Option_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._marketCd_Option_1.Size = New System.Drawing.Size(57, 17)
		Me._marketCd_Option_1.TabIndex = 236
		Me._marketCd_Option_1.TabStop = True
		Me._marketCd_Option_1.Text = "名証"
		Me._marketCd_Option_1.UseVisualStyleBackColor = False
		'
		'_marketCd_Option_2
		'
		Me._marketCd_Option_2.BackColor = System.Drawing.SystemColors.Control
		Me._marketCd_Option_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._marketCd_Option_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.marketCd_Option.SetIndex(Me._marketCd_Option_2, CType(2, Short))
		Me._marketCd_Option_2.Location = New System.Drawing.Point(144, 16)
		Me._marketCd_Option_2.Name = "_marketCd_Option_2"
		Me._marketCd_Option_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._marketCd_Option_2.Size = New System.Drawing.Size(57, 19)
		Me._marketCd_Option_2.TabIndex = 235
		Me._marketCd_Option_2.TabStop = True
		Me._marketCd_Option_2.Text = "ＨＣ"
		Me._marketCd_Option_2.UseVisualStyleBackColor = False
		'
		'_marketCd_Option_3
		'
		Me._marketCd_Option_3.BackColor = System.Drawing.SystemColors.Control
		Me._marketCd_Option_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._marketCd_Option_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.marketCd_Option.SetIndex(Me._marketCd_Option_3, CType(3, Short))
		Me._marketCd_Option_3.Location = New System.Drawing.Point(208, 16)
		Me._marketCd_Option_3.Name = "_marketCd_Option_3"
		Me._marketCd_Option_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._marketCd_Option_3.Size = New System.Drawing.Size(49, 17)
		Me._marketCd_Option_3.TabIndex = 234
		Me._marketCd_Option_3.TabStop = True
		Me._marketCd_Option_3.Text = "ＪＱ"
		Me._marketCd_Option_3.UseVisualStyleBackColor = False
		'
		'Futures_Frame
		'
		Me.Futures_Frame.BackColor = System.Drawing.SystemColors.Control
		Me.Futures_Frame.Controls.Add(Me.OrderMarket_Combo)
		Me.Futures_Frame.Controls.Add(Me._Futures_Option_1)
		Me.Futures_Frame.Controls.Add(Me._Futures_Option_0)
		Me.Futures_Frame.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Futures_Frame.Location = New System.Drawing.Point(199, 16)
		Me.Futures_Frame.Name = "Futures_Frame"
		Me.Futures_Frame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Futures_Frame.Size = New System.Drawing.Size(265, 41)
		Me.Futures_Frame.TabIndex = 227
		Me.Futures_Frame.TabStop = False
		Me.Futures_Frame.Text = "先物区分（マンスリー限月は無効）"
		Me.Futures_Frame.Visible = False
		'
		'OrderMarket_Combo
		'
		Me.OrderMarket_Combo.Enabled = False
		Me.OrderMarket_Combo.FormattingEnabled = True
		Me.OrderMarket_Combo.Items.AddRange(New Object() {"日中", "夕場"})
		Me.OrderMarket_Combo.Location = New System.Drawing.Point(177, 16)
		Me.OrderMarket_Combo.Name = "OrderMarket_Combo"
		Me.OrderMarket_Combo.Size = New System.Drawing.Size(72, 20)
		Me.OrderMarket_Combo.TabIndex = 230
		'
		'_Futures_Option_1
		'
		Me._Futures_Option_1.BackColor = System.Drawing.SystemColors.Control
		Me._Futures_Option_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Futures_Option_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Futures_Option.SetIndex(Me._Futures_Option_1, CType(1, Short))
		Me._Futures_Option_1.Location = New System.Drawing.Point(92, 16)
		Me._Futures_Option_1.Name = "_Futures_Option_1"
		Me._Futures_Option_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Futures_Option_1.Size = New System.Drawing.Size(78, 17)
		Me._Futures_Option_1.TabIndex = 229
		Me._Futures_Option_1.TabStop = True
		Me._Futures_Option_1.Text = "先物期先"
		Me._Futures_Option_1.UseVisualStyleBackColor = False
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me._kai_Text_15)
		Me.Frame2.Controls.Add(Me._kai_Text_14)
		Me.Frame2.Controls.Add(Me._kai_Text_13)
		Me.Frame2.Controls.Add(Me._kai_Text_12)
		Me.Frame2.Controls.Add(Me._kai_Text_11)
		Me.Frame2.Controls.Add(Me._kai_Text_10)
		Me.Frame2.Controls.Add(Me._kehaine_Text_15)
		Me.Frame2.Controls.Add(Me._kehaine_Text_14)
		Me.Frame2.Controls.Add(Me._kehaine_Text_13)
		Me.Frame2.Controls.Add(Me._kehaine_Text_12)
		Me.Frame2.Controls.Add(Me._kehaine_Text_11)
		Me.Frame2.Controls.Add(Me._kehaine_Text_10)
		Me.Frame2.Controls.Add(Me._uri_Text_15)
		Me.Frame2.Controls.Add(Me._uri_Text_14)
		Me.Frame2.Controls.Add(Me._uri_Text_13)
		Me.Frame2.Controls.Add(Me._uri_Text_12)
		Me.Frame2.Controls.Add(Me._uri_Text_11)
		Me.Frame2.Controls.Add(Me._uri_Text_10)
		Me.Frame2.Controls.Add(Me._uri_Text_9)
		Me.Frame2.Controls.Add(Me._uri_Text_8)
		Me.Frame2.Controls.Add(Me._uri_Text_7)
		Me.Frame2.Controls.Add(Me._uri_Text_6)
		Me.Frame2.Controls.Add(Me._uri_Text_5)
		Me.Frame2.Controls.Add(Me._kai_Text_9)
		Me.Frame2.Controls.Add(Me._kai_Text_8)
		Me.Frame2.Controls.Add(Me._kai_Text_7)
		Me.Frame2.Controls.Add(Me._kai_Text_6)
		Me.Frame2.Controls.Add(Me._kai_Text_5)
		Me.Frame2.Controls.Add(Me._uri_Text_4)
		Me.Frame2.Controls.Add(Me._uri_Text_3)
		Me.Frame2.Controls.Add(Me._uri_Text_2)
		Me.Frame2.Controls.Add(Me._uri_Text_1)
		Me.Frame2.Controls.Add(Me._uri_Text_0)
		Me.Frame2.Controls.Add(Me._kai_Text_4)
		Me.Frame2.Controls.Add(Me._kai_Text_3)
		Me.Frame2.Controls.Add(Me._kai_Text_2)
		Me.Frame2.Controls.Add(Me._kai_Text_1)
		Me.Frame2.Controls.Add(Me._kai_Text_0)
		Me.Frame2.Controls.Add(Me._kehaine_Text_9)
		Me.Frame2.Controls.Add(Me._kehaine_Text_8)
		Me.Frame2.Controls.Add(Me._kehaine_Text_7)
		Me.Frame2.Controls.Add(Me._kehaine_Text_6)
		Me.Frame2.Controls.Add(Me._kehaine_Text_5)
		Me.Frame2.Controls.Add(Me._kehaine_Text_4)
		Me.Frame2.Controls.Add(Me._kehaine_Text_3)
		Me.Frame2.Controls.Add(Me._kehaine_Text_2)
		Me.Frame2.Controls.Add(Me._kehaine_Text_1)
		Me.Frame2.Controls.Add(Me._kehaine_Text_0)
		Me.Frame2.Controls.Add(Me._Label1_13)
		Me.Frame2.Controls.Add(Me._Label1_12)
		Me.Frame2.Controls.Add(Me._Label1_11)
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(256, 104)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(209, 349)
		Me.Frame2.TabIndex = 52
		Me.Frame2.TabStop = False
		Me.Frame2.Text = "気配値"
		'
		'_kai_Text_15
		'
		Me._kai_Text_15.AcceptsReturn = True
		Me._kai_Text_15.BackColor = System.Drawing.SystemColors.Window
		Me._kai_Text_15.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai_Text_15.ForeColor = System.Drawing.Color.Red
		Me.kai_Text.SetIndex(Me._kai_Text_15, CType(15, Short))
		Me._kai_Text_15.Location = New System.Drawing.Point(136, 317)
		Me._kai_Text_15.MaxLength = 0
		Me._kai_Text_15.Name = "_kai_Text_15"
		Me._kai_Text_15.ReadOnly = True
		Me._kai_Text_15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai_Text_15.Size = New System.Drawing.Size(65, 19)
		Me._kai_Text_15.TabIndex = 103
		Me._kai_Text_15.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'_kai_Text_14
		'
		Me._kai_Text_14.AcceptsReturn = True
		Me._kai_Text_14.BackColor = System.Drawing.SystemColors.Window
		Me._kai_Text_14.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai_Text_14.ForeColor = System.Drawing.Color.Red
		Me.kai_Text.SetIndex(Me._kai_Text_14, CType(14, Short))
		Me._kai_Text_14.Location = New System.Drawing.Point(136, 298)
		Me._kai_Text_14.MaxLength = 0
		Me._kai_Text_14.Name = "_kai_Text_14"
		Me._kai_Text_14.ReadOnly = True
		Me._kai_Text_14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai_Text_14.Size = New System.Drawing.Size(65, 19)
		Me._kai_Text_14.TabIndex = 102
		Me._kai_Text_14.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'_kai_Text_13
		'
		Me._kai_Text_13.AcceptsReturn = True
		Me._kai_Text_13.BackColor = System.Drawing.SystemColors.Window
		Me._kai_Text_13.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai_Text_13.ForeColor = System.Drawing.Color.Red
		Me.kai_Text.SetIndex(Me._kai_Text_13, CType(13, Short))
		Me._kai_Text_13.Location = New System.Drawing.Point(136, 279)
		Me._kai_Text_13.MaxLength = 0
		Me._kai_Text_13.Name = "_kai_Text_13"
		Me._kai_Text_13.ReadOnly = True
		Me._kai_Text_13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai_Text_13.Size = New System.Drawing.Size(65, 19)
		Me._kai_Text_13.TabIndex = 101
		Me._kai_Text_13.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'_kai_Text_12
		'
		Me._kai_Text_12.AcceptsReturn = True
		Me._kai_Text_12.BackColor = System.Drawing.SystemColors.Window
		Me._kai_Text_12.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai_Text_12.ForeColor = System.Drawing.Color.Red
		Me.kai_Text.SetIndex(Me._kai_Text_12, CType(12, Short))
		Me._kai_Text_12.Location = New System.Drawing.Point(136, 260)
		Me._kai_Text_12.MaxLength = 0
		Me._kai_Text_12.Name = "_kai_Text_12"
		Me._kai_Text_12.ReadOnly = True
		Me._kai_Text_12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai_Text_12.Size = New System.Drawing.Size(65, 19)
		Me._kai_Text_12.TabIndex = 100
		Me._kai_Text_12.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'_kai_Text_11
		'
		Me._kai_Text_11.AcceptsReturn = True
		Me._kai_Text_11.BackColor = System.Drawing.SystemColors.Window
		Me._kai_Text_11.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai_Text_11.ForeColor = System.Drawing.Color.Red
		Me.kai_Text.SetIndex(Me._kai_Text_11, CType(11, Short))
		Me._kai_Text_11.Location = New System.Drawing.Point(136, 241)
		Me._kai_Text_11.MaxLength = 0
		Me._kai_Text_11.Name = "_kai_Text_11"
		Me._kai_Text_11.ReadOnly = True
		Me._kai_Text_11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._kai_Text_11.Size = New System.Drawing.Size(65, 19)
		Me._kai_Text_11.TabIndex = 99
		Me._kai_Text_11.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'_kai_Text_10
		'
		Me._kai_Text_10.AcceptsReturn = True
		Me._kai_Text_10.BackColor = System.Drawing.SystemColors.Window
		Me._kai_Text_10.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._kai_Text_10.ForeColor = System.Drawing.Color.Red
		Me.kai_Text.SetIndex(Me._kai_Text_10, CType(10, Short))
		Me._kai_Text_10.Location = New System.Drawing.Point(136, 222)
		Me._kai_Text_10.MaxLength = 0
		Me.InitializeComponentPart2()
		Me.InitializeComponentPart3()
		Me.InitializeComponentPart4()
		Me.InitializeComponentPart5()
	End Sub
#End Region
End Class
