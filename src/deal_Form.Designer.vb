Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Class deal_Form
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。

		InitializeComponent()
		VB6.SetItemData(execCondCd_Combo, 0, 1)
		VB6.SetItemData(execCondCd_Combo, 1, 2)
		VB6.SetItemData(execCondCd_Combo, 2, 3)
		VB6.SetItemData(execCondCd_Combo, 3, 4)
		VB6.SetItemData(execCondCd_Combo, 4, 7)
		VB6.SetItemData(execCondCd2_Combo, 0, 1)
		VB6.SetItemData(execCondCd2_Combo, 1, 2)
		VB6.SetItemData(execCondCd2_Combo, 2, 3)
		VB6.SetItemData(execCondCd2_Combo, 3, 4)
		VB6.SetItemData(execCondCd2_Combo, 4, 7)
		VB6.SetItemData(Deal3_Combo, 0, 0)
		VB6.SetItemData(Deal3_Combo, 1, 0)
		VB6.SetItemData(Deal3_Combo, 2, 1)
		VB6.SetItemData(Deal3_Combo, 3, 1)
		VB6.SetItemData(Deal3_Combo, 4, 1)
		VB6.SetItemData(Deal3_Combo, 5, 1)
		VB6.SetItemData(Deal3_Combo, 6, 0)
		VB6.SetItemData(Deal3_Combo, 7, 1)

	End Sub

	'フォームは Windows フォーム デザイナで使用するために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	Private CookieString(100) As String
	Private parm(100) As String
	Private outvalue(100) As String

	Public WithEvents help_Command As System.Windows.Forms.Button
	Public WithEvents End_Command As System.Windows.Forms.Button
	Public WithEvents Timer1 As System.Windows.Forms.Timer
	Public WithEvents StatusBar1 As AxComctlLib.AxStatusBar
	Public WithEvents logout_Command As System.Windows.Forms.Button
	Public WithEvents _Deal_Option_2 As System.Windows.Forms.RadioButton
	Public WithEvents _Deal_Option_1 As System.Windows.Forms.RadioButton
	Public WithEvents _Deal_Option_0 As System.Windows.Forms.RadioButton
	Public WithEvents DealType_Frame As System.Windows.Forms.GroupBox
	Public WithEvents search_Command As System.Windows.Forms.Button
	Public WithEvents meigara_search_code_Text As System.Windows.Forms.TextBox
	Public WithEvents _Label1_0 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents _marketCd_Option_0 As System.Windows.Forms.RadioButton
	Public WithEvents _marketCd_Option_1 As System.Windows.Forms.RadioButton
	Public WithEvents _marketCd_Option_2 As System.Windows.Forms.RadioButton
	Public WithEvents _marketCd_Option_3 As System.Windows.Forms.RadioButton
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents _Futures_Option_1 As System.Windows.Forms.RadioButton
	Public WithEvents _Futures_Option_0 As System.Windows.Forms.RadioButton
	Public WithEvents Futures_Frame As System.Windows.Forms.GroupBox
	Public WithEvents _uri_Text_9 As System.Windows.Forms.TextBox
	Public WithEvents _uri_Text_8 As System.Windows.Forms.TextBox
	Public WithEvents _uri_Text_7 As System.Windows.Forms.TextBox
	Public WithEvents _uri_Text_6 As System.Windows.Forms.TextBox
	Public WithEvents _uri_Text_5 As System.Windows.Forms.TextBox
	Public WithEvents _kai_Text_9 As System.Windows.Forms.TextBox
	Public WithEvents _kai_Text_8 As System.Windows.Forms.TextBox
	Public WithEvents _kai_Text_7 As System.Windows.Forms.TextBox
	Public WithEvents _kai_Text_6 As System.Windows.Forms.TextBox
	Public WithEvents _kai_Text_5 As System.Windows.Forms.TextBox
	Public WithEvents _uri_Text_4 As System.Windows.Forms.TextBox
	Public WithEvents _uri_Text_3 As System.Windows.Forms.TextBox
	Public WithEvents _uri_Text_2 As System.Windows.Forms.TextBox
	Public WithEvents _uri_Text_1 As System.Windows.Forms.TextBox
	Public WithEvents _uri_Text_0 As System.Windows.Forms.TextBox
	Public WithEvents _kai_Text_4 As System.Windows.Forms.TextBox
	Public WithEvents _kai_Text_3 As System.Windows.Forms.TextBox
	Public WithEvents _kai_Text_2 As System.Windows.Forms.TextBox
	Public WithEvents _kai_Text_1 As System.Windows.Forms.TextBox
	Public WithEvents _kai_Text_0 As System.Windows.Forms.TextBox
	Public WithEvents _kehaine_Text_9 As System.Windows.Forms.TextBox
	Public WithEvents _kehaine_Text_8 As System.Windows.Forms.TextBox
	Public WithEvents _kehaine_Text_7 As System.Windows.Forms.TextBox
	Public WithEvents _kehaine_Text_6 As System.Windows.Forms.TextBox
	Public WithEvents _kehaine_Text_5 As System.Windows.Forms.TextBox
	Public WithEvents _kehaine_Text_4 As System.Windows.Forms.TextBox
	Public WithEvents _kehaine_Text_3 As System.Windows.Forms.TextBox
	Public WithEvents _kehaine_Text_2 As System.Windows.Forms.TextBox
	Public WithEvents _kehaine_Text_1 As System.Windows.Forms.TextBox
	Public WithEvents _kehaine_Text_0 As System.Windows.Forms.TextBox
	Public WithEvents _Label1_13 As System.Windows.Forms.Label
	Public WithEvents _Label1_12 As System.Windows.Forms.Label
	Public WithEvents _Label1_11 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents _kakaku_Text_5 As System.Windows.Forms.TextBox
	Public WithEvents _kakaku_Text_4 As System.Windows.Forms.TextBox
#End Region
End Class
