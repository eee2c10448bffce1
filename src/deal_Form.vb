' Declares the designer-side part of a Windows Forms trading form: the controls it exposes and a
' large block of private state. Option Strict Off allows late binding and implicit narrowing
' conversions in this partial class, while Option Explicit On still requires every variable to be
' declared. The fields fall into families named for sessions, DDE feeds held in NDde clients,
' per-field blink counters, password and date strings, and order and position steps. There are
' also two groups of constants: numeric step ids and byte offsets into an NTP header. No method is
' declared here, so how these fields change is decided entirely by the other parts of the class.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports NDde.Client

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
#Disable Warning BC42105 ' 'return' ステートメントの式は関数の戻り値の型に変換できません。
#Disable Warning BC42105 ' 値を返さない関数から値が戻っています。
#Disable Warning BC42105 ' 値を返さない関数から値が戻っています。
#Disable Warning BC42105 ' 値を返さない関数から値が戻っています。
#Disable Warning BC42105 ' 値を返さない関数から値が戻っています。
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' ToolTip1 is Public, while the controls below are Friend WithEvents. WithEvents lets Handles
    ''' clauses elsewhere in the class bind to their events, and assigning a new control to one of
    ''' these fields moves those handlers onto the new control.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents NewOrderDateTime_Label As System.Windows.Forms.Label
    Friend WithEvents PositionOrderDateTime_Label As System.Windows.Forms.Label
    ''' <summary>
    ''' These type names are unqualified, and System.Windows.Forms is not imported in this file, so
    ''' they resolve only through a project-level import of that namespace.
    ''' </summary>
    Friend WithEvents DateTimePicker1 As DateTimePicker
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents DDE_RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents DDE_RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents WebBrowser1 As WebBrowser
    Friend WithEvents Login_Button2 As Button
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents TargetPriceTextBox As TextBox
    Friend WithEvents OperatorComboBox As ComboBox
    Friend WithEvents TrackBar1 As TrackBar
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Mail_Send_Button As Button
    Friend WithEvents ErrorComboBox As ComboBox
#End Region

    ''' <summary>
    ''' Every field below starts with its type's default until code assigns it: False for Boolean, 0
    ''' for numbers, Nothing for String, arrays and objects, and Date.MinValue (1/1/0001) for Date.
    ''' Any comparison of a Date field with Now therefore sees the earliest possible date first.
    ''' </summary>
    Private oHttpStatus As Boolean
    Private DocumentCompletedCount As Integer
    Private DocumentCompletedWaitCount As Integer
    Private nowdate As Date
    Private apppath As String
    Private OutprintResponse As Boolean
    Private YoryokuMailSend As Boolean
    Private MaximizedContinue As Boolean
    Private MonthlyContractMonth As Boolean
    Private MailStop As Boolean
    Private administratorpasskey As String
    Private administratorpassword As String
    Private administratorpasscheck As Boolean
    Private ktecstartdate As String
    Private analysispasskey As String
    Private analysispassword As String
    Private ktecsystemdir As String
    Private analysispasscheck As Boolean
    Private analysisandtrialpasscheck As Boolean
    ''' <summary>
    ''' These strings are named after text fields 7 and 8, and the "2" set repeats the same four
    ''' names for a second group of fields.
    ''' </summary>
    Private save_kehaine_Text_7 As String
    Private save_kehaine_Text_8 As String
    Private save_uri_Text_7 As String
    Private save_kai_Text_8 As String
    Private save_kehaine2_Text_7 As String
    Private save_kehaine2_Text_8 As String
    Private save_uri2_Text_7 As String
    Private save_kai2_Text_8 As String
    Private EvaluationNgCheck As Boolean
    Private Intargetpath As Boolean
    Private ktecanalysisandcalvafendate As String
    Private eccipherktecanalysisautodate As String
    Private calvafenstartdate As String
    Private eccipherautodate As String
    Private calvafenstartversion As String
    Private eccipherautoversion As String
    Private trialpasscheck As Boolean
    Private TrialCompileMode As Boolean
    Private calvafenday As String
    Private calvafenagent As String
    Private calvafenagentload As Boolean
    Private AgentInfomation As String
    Private calvafencontinue As Boolean
    Private calvafenpasscheck As Boolean
    Private trialpassdate As Date
    Private calvafenpassdate As Date
    Private calvafencontinuationpassword As String
    Private TickDataSimulationLogin As Boolean
    Private TickDataSimulationMode As Boolean
    Private TickDataSimulationDateTime As Date
    ''' <summary>
    ''' TickDataSimulationPrice is a Double, while WLimitPrice and OneTick below are Single, so
    ''' values copied between them can lose precision.
    ''' </summary>
    Private TickDataSimulationPrice As Double
    Private GetPostErrDateTime As Date
    Private AgentSpeakStop As Boolean
    Private ExchangekCheck As Boolean
    Private LogoutControlActionStop As Boolean
    Private AutodealDataAnalysisNo As Integer
    Private ReverseLimitOperationId As Integer
    Private WLimitPriceId As Integer
    ''' <summary>
    ''' Single holds about seven significant digits, so a price such as 12345.67 is already at its
    ''' limit, and any further decimal places are rounded away when stored here.
    ''' </summary>
    Private WLimitPrice As Single
    Private WLimitOption As Integer
    Private RLimitOption As Integer
    Private OneTick As Single
    Private Cookiecount As Integer
    Private search2_Command_Simulation As Boolean
    ''' <summary>
    ''' Short limits this click count to -32768..32767; with VB's default overflow checking,
    ''' incrementing past 32767 raises an OverflowException.
    ''' </summary>
    Private Limit_Label_Click_Count As Short
    Private GetLoginDate As Boolean
    Private nikkeidate As String
    Private calvafencompanyid As Short
    Private GetPostError As Integer
    Private CalvafencompanyidCharacter As String
    Private fxddeserverid As Short
    Private fxsimbleusd As String
    Private fxsimbleeur As String
    Private fxsimbledj30m As String
    Private GetPostoHttpCount As Integer
    Private BeforeStatusid As String
    Private SameBeforeStatusidCount As Integer
    Private systemcount As Short
    Private searchmeigarax As String
    ''' <summary>
    ''' This is another Single, with the same roughly seven-digit precision as WLimitPrice.
    ''' </summary>
    Private searchzaimutanikabux As Single
    Private CommonDialogFileOk As Boolean
    Private MgnAccountCd3 As String
    Private LogoutControlTime As Date
    ''' <summary>
    ''' The array is declared without bounds, so it stays Nothing until a ReDim. Its length is
    ''' tracked separately in AUTO_DEAL_LIST_COUNT, which means the two must be updated together,
    ''' and UBound cannot be called before the first ReDim.
    ''' </summary>
    Private AUTO_DEAL_LIST() As String
    Private AUTO_DEAL_LIST_COUNT As Integer
    Private DummyLoginCount As Integer
    Private AutoTradeOnlyCount As Integer
    Private AutoTradeOnly As Boolean
    Private execprocess As Boolean
    Private save_autodealdata_MsgId As Integer
    Private NTPhostid As Integer
    Private NTPInterval As Integer
    Private MailNo As Integer
    Private SaveBeforeNow As Date
    Private DdeLastUpdateTime As Date
    Private FtNewMonth4 As String
    Private NewDdeBeforeFxData As String
    Private PositionDdeBeforeFxData As String
    Private SessionID As String
    Private EngineID As String
    Private Mobile1ID As String
    Private Mobile2ID As String
    Private Mobile3ID As String
    Private _xpxi As String
    Private jgiwwwID As String
    Private attrSrcKey As String
    Private encodePrm As String
    Private actionstring As String
    Private ActionHtmlNumber As Short
    Private StkYoryoku As String
    Private MrgYoryoku As String
    Private FtYoryoku As String
    Private basedir As String
    Private MarketCd As String
    Private getparmcount As Short
    Private strURI As String
    Private sendparm As String
    Private HomePageCharset As String
    Private Errinfomation As String
    Private Msginfomation As String
    ''' <summary>
    ''' Like AUTO_DEAL_LIST, this array is Nothing until ReDim, and its size is tracked separately
    ''' by Requestlistcount. That count is a Short, so it cannot exceed 32767 entries.
    ''' </summary>
    Private Requestlist() As Module1.requestlisttype
    Private Requestlistcount As Short
    Private Positionlistcount As Short
    Private FuturesPositioncount As Short
    Private TimerAction As Boolean
    Private JoinvestFtLogin As Boolean
    Private AutodealExecution As Boolean
    Private NewOrderFormResponseText As String
    Private PositionStkListText As String
    Private PositionMgnListText As String
    Private PositionFtListText As String
    Private account0_stk_mgn0 As Boolean
    Private account1_stk_mgn0 As Boolean
    Private account0_stk_mgn1 As Boolean
    Private account1_stk_mgn1 As Boolean
    Private account_futures As Boolean
    Private firstcalvafen As Boolean
    Private autologoutcntrollasttime As Date
    Private PositionOrderRetryCount As Short
    Private RetryTimeMagn As Short
    Private OrderSuccess As Boolean
    Private LoginSuccess As Boolean
    Private Login1mobile As Boolean
    Private Login4mobile As Boolean
    Private PositionOrderhttps As String
    Private PositionOrderClickIndex As Integer
    Private PositionOrderparm As String
    Private PositionOrderValue As String
    Private Futures0Limitday As String
    Private Futures1Limitday As String
    Private Futures2Limitday As String
    Private Futures1UriPositionValue As String
    Private Futures2UriPositionValue As String
    Private Futures1KaiPositionValue As String
    Private Futures2KaiPositionValue As String
    Private Futures1MiniUriPositionValue As String
    Private Futures2MiniUriPositionValue As String
    Private Futures1MiniKaiPositionValue As String
    Private Futures2MiniKaiPositionValue As String
    ''' <summary>
    ''' There are six NDde DdeClient fields: request clients for New and Position, main clients for
    ''' each, and a second client for each. All start as Nothing. DdeClient is disposable, so code
    ''' that replaces one should dispose the old instance first.
    ''' </summary>
    Private NewDdeRequestClient As DdeClient
    Private PositionDdeRequestClient As DdeClient
    Private NewDdeClient As DdeClient
    Private PositionDdeClient As DdeClient
    Private NewDdeClient2 As DdeClient
    Private PositionDdeClient2 As DdeClient
    Private NewDdeTickersymbol As String
    Private PositionDdeTickersymbol As String
    ''' <summary>
    ''' Each blink counter is a Byte (0..255); with default overflow checks, adding past 255 throws.
    ''' The first set covers kakaku 0-5, uri 0-8, kai 8-15 and kehaine 0-15. The "2" set repeats
    ''' this pattern, except that kai2 starts at index 5.
    ''' </summary>
    Private Blink_kakaku_Text_0count As Byte
    Private Blink_kakaku_Text_1count As Byte
    Private Blink_kakaku_Text_2count As Byte
    Private Blink_kakaku_Text_3count As Byte
    Private Blink_kakaku_Text_4count As Byte
    Private Blink_kakaku_Text_5count As Byte
    Private Blink_uri_Text_0count As Byte
    Private Blink_uri_Text_1count As Byte
    Private Blink_uri_Text_2count As Byte
    Private Blink_uri_Text_3count As Byte
    Private Blink_uri_Text_4count As Byte
    Private Blink_uri_Text_5count As Byte
    Private Blink_uri_Text_6count As Byte
    Private Blink_uri_Text_7count As Byte
    Private Blink_kai_Text_8count As Byte
    Private Blink_kai_Text_9count As Byte
    Private Blink_kai_Text_10count As Byte
    Private Blink_kai_Text_11count As Byte
    Private Blink_kai_Text_12count As Byte
    Private Blink_kai_Text_13count As Byte
    Private Blink_kai_Text_14count As Byte
    Private Blink_kai_Text_15count As Byte
    Private Blink_kehaine_Text_0count As Byte
    Private Blink_kehaine_Text_1count As Byte
    Private Blink_kehaine_Text_2count As Byte
    Private Blink_kehaine_Text_3count As Byte
    Private Blink_kehaine_Text_4count As Byte
    Private Blink_kehaine_Text_5count As Byte
    Private Blink_kehaine_Text_6count As Byte
    Private Blink_kehaine_Text_7count As Byte
    Private Blink_kehaine_Text_8count As Byte
    Private Blink_kehaine_Text_9count As Byte
    Private Blink_kehaine_Text_10count As Byte
    Private Blink_kehaine_Text_11count As Byte
    Private Blink_kehaine_Text_12count As Byte
    Private Blink_kehaine_Text_13count As Byte
    Private Blink_kehaine_Text_14count As Byte
    Private Blink_kehaine_Text_15count As Byte
    ''' <summary>
    ''' Blink_uri_Text_8count is declared after the kehaine block rather than with uri 0-7, and
    ''' Blink_uri2_Text_8count sits in the same position at the end of the second set.
    ''' </summary>
    Private Blink_uri_Text_8count As Byte
    Private Blink_kakaku2_Text_0count As Byte
    Private Blink_kakaku2_Text_1count As Byte
    Private Blink_kakaku2_Text_2count As Byte
    Private Blink_kakaku2_Text_3count As Byte
    Private Blink_kakaku2_Text_4count As Byte
    Private Blink_kakaku2_Text_5count As Byte
    Private Blink_uri2_Text_0count As Byte
    Private Blink_uri2_Text_1count As Byte
    Private Blink_uri2_Text_2count As Byte
    Private Blink_uri2_Text_3count As Byte
    Private Blink_uri2_Text_4count As Byte
    Private Blink_uri2_Text_5count As Byte
    Private Blink_uri2_Text_6count As Byte
    Private Blink_uri2_Text_7count As Byte
    Private Blink_kai2_Text_5count As Byte
    Private Blink_kai2_Text_6count As Byte
    Private Blink_kai2_Text_7count As Byte
    Private Blink_kai2_Text_8count As Byte
    Private Blink_kai2_Text_9count As Byte
    Private Blink_kai2_Text_10count As Byte
    Private Blink_kai2_Text_11count As Byte
    Private Blink_kai2_Text_12count As Byte
    Private Blink_kai2_Text_13count As Byte
    Private Blink_kai2_Text_14count As Byte
    Private Blink_kai2_Text_15count As Byte
    Private Blink_kehaine2_Text_0count As Byte
    Private Blink_kehaine2_Text_1count As Byte
    Private Blink_kehaine2_Text_2count As Byte
    Private Blink_kehaine2_Text_3count As Byte
    Private Blink_kehaine2_Text_4count As Byte
    Private Blink_kehaine2_Text_5count As Byte
    Private Blink_kehaine2_Text_6count As Byte
    Private Blink_kehaine2_Text_7count As Byte
    Private Blink_kehaine2_Text_8count As Byte
    Private Blink_kehaine2_Text_9count As Byte
    Private Blink_kehaine2_Text_10count As Byte
    Private Blink_kehaine2_Text_11count As Byte
    Private Blink_kehaine2_Text_12count As Byte
    Private Blink_kehaine2_Text_13count As Byte
    Private Blink_kehaine2_Text_14count As Byte
    Private Blink_kehaine2_Text_15count As Byte
    Private Blink_uri2_Text_8count As Byte
    Private DdeMode As Boolean
    Private DdeMode2 As Boolean
    Private SecondBrandDde As Boolean
    Private SecondBrandDde2 As Boolean
    Private DollDde As Boolean
    Private DollDde2 As Boolean
    ''' <summary>
    ''' DdeErrorcount is an Integer, separate from the DDEretry flag, so the count and the retry
    ''' state are stored independently.
    ''' </summary>
    Private DdeErrorcount As Integer
    Private DDEretry As Boolean
    Private N225MSymbol As String
    Private AutoDealMsgControl As Boolean
    Private randomtime As Integer
    Private Expect100ContinueFalse As Boolean
    Private sqevening As Boolean
    Private EvaluationSystemName As String
    Private auto_Agent As AgentObjects.Agent
    ''' <summary>
    ''' The step ids are Short values and follow a pattern. Within a block, the tens digit tracks
    ''' the name suffix: StkNewId 1000, StkNewId2 1010, StkNewId3 1020, StkNewId4 1030. A confirm id
    ''' adds 100 (StkNewId 1000 becomes StkConfirmId 1100), and a cancel-confirm id adds 200 (1200).
    ''' Every value in this list is distinct.
    ''' </summary>
    Private Const StkNewId As Short = 1000
    Private Const StkNewId2 As Short = 1010
    Private Const StkNewId3 As Short = 1020
    ''' <summary>
    ''' QuarterlyReportId 1022 sits inside the stock-new block, two above StkNewId3 1020, in the
    ''' same way that FtNewId3 7022 sits two above FtLoginId3 7020.
    ''' </summary>
    Private Const QuarterlyReportId As Short = 1022
    Private Const StkNewId4 As Short = 1030
    Private Const StkConfirmId As Short = 1100
    Private Const StkConfirmId2 As Short = 1110
    Private Const StkConfirmId3 As Short = 1120
    Private Const StkConfirmId4 As Short = 1130
    Private Const StkCancelConfirmId As Short = 1200
    Private Const StkMgnCancelConfirmId2 As Short = 1210
    Private Const StkMgnCancelConfirmId3 As Short = 1220
    Private Const StkCancelConfirmId4 As Short = 1230
    Private Const MgnNewId As Short = 2000
    Private Const MgnNewId2 As Short = 2010
    Private Const MgnNewId3 As Short = 2020
    Private Const MgnNewId4 As Short = 2030
    Private Const MgnNewConfirmId As Short = 2100
    Private Const MgnNewConfirmId2 As Short = 2110
    Private Const MgnNewConfirmId3 As Short = 2120
    Private Const MgnNewConfirmId4 As Short = 2130
    ''' <summary>
    ''' Futures ids use the 7xxx range. Each "m" variant adds 2 to its base id: FtNewId4 7030
    ''' becomes FtNewId4m 7032, and FtNewConfirmId4m 7132 is that id plus the usual 100 for a
    ''' confirm.
    ''' </summary>
    Private Const FtNewId2 As Short = 7010
    Private Const FtLoginId3 As Short = 7020
    Private Const FtNewId3 As Short = 7022
    Private Const FtNewConfirmId3 As Short = 7120
    Private Const FtNewId4 As Short = 7030
    Private Const FtNewId4m As Short = 7032
    Private Const FtNewConfirmId4 As Short = 7130
    Private Const FtNewConfirmId4m As Short = 7132
    Private Const FtCancel3 As Short = 7220
    Private Const FtCancelConfirmId3 As Short = 7222
    Private Const FtCancelConfirmId4 As Short = 7230
    Private Const FtCancelConfirmId4m As Short = 7232
    ''' <summary>
    ''' The margin cancel-confirm ids use the stock +200 offset on the 2xxx base: MgnNewId 2000
    ''' becomes 2200, and MgnNewId4 2030 becomes 2230.
    ''' </summary>
    Private Const MgnCancelConfirmId As Short = 2200
    Private Const MgnCancelConfirmId4 As Short = 2230
    Private Const StkPositionId As Short = 3000
    Private Const StkPositionId2 As Short = 3010
    Private Const StkPositionId3 As Short = 3020
    Private Const StkPositionId4 As Short = 3030
    ''' <summary>
    ''' StkPrePositionId4 3530 is StkPositionId4 3030 plus 500. MgnPrePositionId4 4530 and
    ''' FtPrePositionId4 8530 apply the same +500 to MgnRepayPositionId4 4030 and FtRepayPositionId4
    ''' 8030.
    ''' </summary>
    Private Const StkPrePositionId4 As Short = 3530
    Private Const MgnPrePositionId4 As Short = 4530
    Private Const StkPositionConfirmId As Short = 3100
    Private Const StkPositionConfirmId2 As Short = 3110
    Private Const StkPositionConfirmId3 As Short = 3120
    Private Const StkPositionConfirmId4 As Short = 3130
    Private Const MgnRepayPositionId As Short = 4000
    Private Const MgnRepayPositionId2 As Short = 4010
    Private Const MgnRepayPositionId3 As Short = 4020
    ''' <summary>
    ''' MgnRepayPositionId32 (4022) is MgnRepayPositionId3 (4020) plus 2, the same +2 offset used by
    ''' the futures "m" ids.
    ''' </summary>
    Private Const MgnRepayPositionId32 As Short = 4022
    Private Const MgnRepayPositionId4 As Short = 4030
    Private Const FtRepayPositionId As Short = 8000
    Private Const FtRepayPositionId2 As Short = 8010
    Private Const FtRepayPositionId3 As Short = 8020
    Private Const FtRepayPositionId4 As Short = 8030
    Private Const FtRepayPositionId4m As Short = 8032
    Private Const FtRepayPositionConfirmId As Short = 8100
    Private Const FtRepayPositionConfirmId3 As Short = 8120
    Private Const FtRepayPositionConfirmId4 As Short = 8130
    Private Const FtRepayPositionConfirmId4m As Short = 8132
    Private Const FtPrePositionId4 As Short = 8530
    Private Const MgnRepayPositionConfirmId As Short = 4100
    Private Const MgnRepayPositionConfirmId2 As Short = 4110
    Private Const MgnRepayPositionConfirmId3 As Short = 4120
    Private Const MgnRepayPositionConfirmId4 As Short = 4130
    ''' <summary>
    ''' The receipt (5xxx) and delivery (6xxx) blocks repeat the full pattern: a base id, tens 10-30
    ''' for suffixes 2-4, and +100 for each confirm id.
    ''' </summary>
    Private Const MgnReceiptPositionId As Short = 5000
    Private Const MgnReceiptPositionId2 As Short = 5010
    Private Const MgnReceiptPositionId3 As Short = 5020
    Private Const MgnReceiptPositionId4 As Short = 5030
    Private Const MgnReceiptPositionConfirmId As Short = 5100
    Private Const MgnReceiptPositionConfirmId2 As Short = 5110
    Private Const MgnReceiptPositionConfirmId3 As Short = 5120
    Private Const MgnReceiptPositionConfirmId4 As Short = 5130
    Private Const MgnDeliveryPositionId As Short = 6000
    Private Const MgnDeliveryPositionId2 As Short = 6010
    Private Const MgnDeliveryPositionId3 As Short = 6020
    Private Const MgnDeliveryPositionId4 As Short = 6030
    Private Const MgnDeliveryPositionConfirmId As Short = 6100
    Private Const MgnDeliveryPositionConfirmId2 As Short = 6110
    Private Const MgnDeliveryPositionConfirmId3 As Short = 6120
    Private Const MgnDeliveryPositionConfirmId4 As Short = 6130
    ''' <summary>
    ''' The refresh ids start at 20000, above every step id declared before them (the highest is
    ''' 8530). The largest, 24000, still fits in a Short (maximum 32767); a value above that would
    ''' not compile as a Short constant.
    ''' </summary>
    Private Const NewOderRefreshId As Short = 20000
    Private Const NewOderRefreshId2 As Short = 20100
    Private Const NewOderRefreshId31 As Short = 20200
    Private Const NewOderRefreshId32 As Short = 20210
    Private Const NewOderRefreshId4 As Short = 20300
    Private Const StkPositionOderRefreshId As Short = 21000
    Private Const MgnRepayPositionOderRefreshId As Short = 22000
    Private Const MgnReceiptPositionOderRefreshId As Short = 23000
    Private Const MgnDeliveryPositionOderRefreshId As Short = 24000
    ''' <summary>
    ''' These constants are byte offsets in the 48-byte NTP packet header. The first four fields are
    ''' one byte each (offsets 0-3). Root delay and root dispersion are four bytes each, at offsets
    ''' 4 and 8, followed by the reference id at 12. Four 8-byte timestamps follow at 16, 24, 32 and
    ''' 40. For example, the transmit timestamp occupies bytes 40-47, with big-endian seconds in the
    ''' first four bytes and the fraction in the last four.
    ''' </summary>
    Private Const NTP_LI_VN_MODE As Integer = 0
    Private Const NTP_STRATUM As Integer = 1
    Private Const NTP_POLL As Integer = 2
    Private Const NTP_PRECISION As Integer = 3
    Private Const NTP_ROOT_DELAY As Integer = 4
    Private Const NTP_ROOT_DISPERSION As Integer = 8
    Private Const NTP_REF_ID As Integer = 12
    Private Const NTP_REF_TIMESTAMP As Integer = 16
    Private Const NTP_ORG_TIMESTAMP As Integer = 24
    Private Const NTP_RECV_TIMESTAMP As Integer = 32
    Private Const NTP_TRANS_TIMESTAMP As Integer = 40
    ''' <summary>
    ''' PaymentDivision starts as False and PaymentRemainValue starts at 0, so a remaining value of
    ''' 0 cannot be told apart from "never set" without checking the flag.
    ''' </summary>
    Private PaymentDivision As Boolean
    Private PaymentRemainValue As Integer
    ''' <summary>
    ''' Both fields have the same Module1.mailslotautodealdata type and are held separately, so each
    ''' one can be set without touching the other.
    ''' </summary>
    Private autodealdatadivision As Module1.mailslotautodealdata
    Private autodealdata As Module1.mailslotautodealdata
End Class
