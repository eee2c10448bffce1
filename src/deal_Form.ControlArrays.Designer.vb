Partial Class deal_Form
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
	Public WithEvents mgnMaturityCd_Option As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents oHttpResponse_Option As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents oHttpResponse_RichTextBox As Microsoft.VisualBasic.Compatibility.VB6.RichTextBoxArray
	Public WithEvents tradeType_Option As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents uri2_Text As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents uri_Text As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
#End Region 
End Class
