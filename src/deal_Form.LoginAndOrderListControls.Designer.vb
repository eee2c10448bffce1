Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' Handles clauses bind through these WithEvents fields. Assigning a different control to a
    ''' field moves its handlers to that control and detaches them from the old one, so only the
    ''' designer should assign these fields.
    ''' </summary>
    Public WithEvents Ft_Check As System.Windows.Forms.CheckBox
    Public WithEvents Status3_Combo As System.Windows.Forms.ComboBox
    Public WithEvents Deal3_Combo As System.Windows.Forms.ComboBox
    Public WithEvents meigara_search_code3_Text As System.Windows.Forms.TextBox
    Public WithEvents Sort3_Combo As System.Windows.Forms.ComboBox
    Public WithEvents Period3_Combo As System.Windows.Forms.ComboBox
    Public WithEvents search3_Command As System.Windows.Forms.Button
    Public WithEvents accountCd3_Combo As System.Windows.Forms.ComboBox
    Public WithEvents _Label1_36 As System.Windows.Forms.Label
    Public WithEvents _Label1_18 As System.Windows.Forms.Label
    Public WithEvents _Label1_19 As System.Windows.Forms.Label
    Public WithEvents _Label1_17 As System.Windows.Forms.Label
    Public WithEvents _Label1_16 As System.Windows.Forms.Label
    Public WithEvents _Label1_15 As System.Windows.Forms.Label
    Public WithEvents Frame13 As System.Windows.Forms.GroupBox
    Public WithEvents VScroll1 As System.Windows.Forms.VScrollBar
    ''' <summary>
    ''' This is an ActiveX wrapper, so the MSFlexGrid COM control has to be registered on the
    ''' machine or the form cannot be created.
    ''' </summary>
    Public WithEvents MSFlexGrid1 As AxMSFlexGridLib.AxMSFlexGrid
    Public WithEvents Frame14 As System.Windows.Forms.GroupBox
    Public WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents _Company_Option_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Company_Option_2 As System.Windows.Forms.RadioButton
    Public WithEvents _DealPassWord_Text_2 As System.Windows.Forms.TextBox
    Public WithEvents _LoginPassWord_Text_2 As System.Windows.Forms.TextBox
    Public WithEvents _LoginId_Text_2 As System.Windows.Forms.TextBox
    Public WithEvents _DealPassWord_Text_1 As System.Windows.Forms.TextBox
    Public WithEvents _LoginPassWord_Text_1 As System.Windows.Forms.TextBox
    Public WithEvents _LoginId_Text_1 As System.Windows.Forms.TextBox
    Public WithEvents _Company_Option_0 As System.Windows.Forms.RadioButton
    Public WithEvents _DealPassWord_Text_0 As System.Windows.Forms.TextBox
    Public WithEvents _LoginPassWord_Text_0 As System.Windows.Forms.TextBox
    Public WithEvents _LoginId_Text_0 As System.Windows.Forms.TextBox
    Public WithEvents _Label1_22 As System.Windows.Forms.Label
    Public WithEvents _Label1_21 As System.Windows.Forms.Label
    Public WithEvents _Label1_20 As System.Windows.Forms.Label
    Public WithEvents Frame15 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These fields are Public, so other forms can read and change these controls directly, not
    ''' just this form's own code.
    ''' </summary>
    Public WithEvents user_Text As System.Windows.Forms.TextBox
    Public WithEvents Limit_Label As System.Windows.Forms.Label
    Public WithEvents License_Frame As System.Windows.Forms.GroupBox
    Public WithEvents Agent_Command As System.Windows.Forms.Button
    Public WithEvents Agent_Text As System.Windows.Forms.TextBox
    Public WithEvents Agent_Frame As System.Windows.Forms.GroupBox
    Public WithEvents _SSTab1_TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents login_Command As System.Windows.Forms.Button
    ''' <summary>
    ''' Each VB6-style array raises one shared event for all its member controls. A handler finds
    ''' which control fired by calling the array's GetIndex on the sender, so a member's index must
    ''' stay the same once handlers depend on it.
    ''' </summary>
    Public WithEvents Company_Option As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents DealPassWord_Text As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents Deal_Option As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents Futures_Option As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents LoginId_Text As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents LoginPassWord_Text As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents accountCd_Option As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents kai_Text As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents kakaku_Text As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents kehaine_Text As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents marketCd_Option As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents marketOrderKbn_Option As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
#End Region 
End Class
