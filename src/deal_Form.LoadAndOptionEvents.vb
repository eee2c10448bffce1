' Sets up the deal form when it loads and handles the option, combo and agent-character events
' that reconfigure it. On load it adds a trailing backslash to the application folder path,
' deletes or creates working files and folders, and resets many shared flags and counters. It then
' reads groups of saved settings through subGetDravatixRege and runs the license, password and
' check routines in a fixed order. Company_Option fixes the active company id and which credential
' boxes, labels and combos show, then resets Deal_Option and Deal2_Option, whose handlers switch
' their panels between stock and futures. The three agent handlers share one sequence: unload the
' loaded character, store the new path, call Agent_init.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Changing the account runs the same reset as Deal2_Option_CheckedChanged: the position-order
	''' controls are first disabled, then hidden.
	''' </summary>
	Private Sub accountCd2_Combo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles accountCd2_Combo.SelectedIndexChanged
		position_order_deal_enablefalse()
		position_order_deal_visiblefalse()
	End Sub
	'UPGRADE_WARNING: イベント Agent_Command.Click はトリガされる可能性があります。これは Form イニシャライザ内に示されています。
	Private Sub Agent_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Agent_Command.Click
		' Dir returns an empty string when the agent server file is absent, so the character can
		' only be changed when that file exists at this fixed path.
		If Dir("C:\Windows\Msagent\Agentsvr.exe") <> "" Then
			' The flag is cleared before the dialog opens. The chosen file is taken only if the
			' flag reads True after the dialog closes, because the return value of ShowDialog is
			' not checked.
			CommonDialogFileOk = False
			OpenFileDialog1.Filter = "エージェントキャラクタファイル|*.acs"
			OpenFileDialog1.Title = "エージェントキャラクタファイル"
			OpenFileDialog1.Multiselect = False
			OpenFileDialog1.InitialDirectory = Agent_Text.Text
			OpenFileDialog1.ShowDialog()
			If CommonDialogFileOk = True Then
				Agent_Text.Text = OpenFileDialog1.FileName
				' A character that is already loaded is unloaded first, so Agent_init starts from
				' the newly stored path in calvafenagent rather than stacking a second character
				' under the same id.
				If calvafenagentload Then
					auto_Agent.Characters.Unload("Agentid")
				Else
				End If
				calvafenagent = Agent_Text.Text
				Agent_init()
			Else
			End If
		Else
			MsgBox("Microsoftエージェントがインストールされていません。", MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly Or MsgBoxStyle.ApplicationModal, "株てくおーと")
		End If
	End Sub
	'UPGRADE_WARNING: イベント Agent_Text.DoubleClick はトリガされる可能性があります。これは Form イニシャライザ内に示されています。
	Private Sub Agent_Text_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Agent_Text.DoubleClick
		' Same sequence as Agent_Command_Click, reached by double-clicking the path box instead of
		' pressing the button.
		If Dir("C:\Windows\Msagent\Agentsvr.exe") <> "" Then
			CommonDialogFileOk = False
			OpenFileDialog1.Filter = "エージェントキャラクタファイル|*.acs"
			OpenFileDialog1.Title = "エージェントキャラクタファイル"
			OpenFileDialog1.Multiselect = False
			OpenFileDialog1.InitialDirectory = Agent_Text.Text
			OpenFileDialog1.ShowDialog()
			If CommonDialogFileOk = True Then
				Agent_Text.Text = OpenFileDialog1.FileName
				If calvafenagentload Then
					auto_Agent.Characters.Unload("Agentid")
				Else
				End If
				calvafenagent = Agent_Text.Text
				Agent_init()
			Else
			End If
		Else
			MsgBox("Microsoftエージェントがインストールされていません。", MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly Or MsgBoxStyle.ApplicationModal, "株てくおーと")
		End If
	End Sub
	'UPGRADE_WARNING: イベント Agent_Text.Leave はトリガされる可能性があります。これは Form イニシャライザ内に示されています。
	Private Sub Agent_Text_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Agent_Text.Leave
		' Runs on every focus loss, even when the text did not change. There is no dialog and no
		' check that the agent server or the file exists, so whatever is typed in the box becomes
		' the new path.
		If calvafenagentload Then
			auto_Agent.Characters.Unload("Agentid")
		Else
		End If
		calvafenagent = Agent_Text.Text
		Agent_init()
	End Sub
	'UPGRADE_WARNING: イベント Company_Option.CheckedChanged はトリガされる可能性があります。これは Form イニシャライザ内に示されています。
	Private Sub Company_Option_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Company_Option.CheckedChanged
		' CheckedChanged fires for every option in the array, on uncheck as well as check. The
		' branches test the items in order and the first checked one wins, so repeated runs leave
		' the same state. If none is checked, only subChangeCaption runs.
		If Company_Option.Item(0).Checked = True Then '  0 楽天
			' Ids run 1 to 4, one above the option index. Credential box n always pairs with
			' option n, the same order subGetDravatixRege case 1 fills them in.
			calvafencompanyid = 1
			' The id plus an underscore, for example 2 gives "2_".
			CalvafencompanyidCharacter = calvafencompanyid & "_"
			LoginId_Text.Item(0).Visible = True
			LoginId_Text.Item(1).Visible = False
			LoginId_Text.Item(2).Visible = False
			LoginId_Text.Item(3).Visible = False
			LoginPassWord_Text.Item(0).Visible = True
			LoginPassWord_Text.Item(1).Visible = False
			LoginPassWord_Text.Item(2).Visible = False
			LoginPassWord_Text.Item(3).Visible = False
			DealPassWord_Text.Item(0).Visible = True
			DealPassWord_Text.Item(1).Visible = False
			DealPassWord_Text.Item(2).Visible = False
			DealPassWord_Text.Item(3).Visible = False

			' Each company shows its own set of these six labels. Id 1 shows all but 36, id 2
			' shows 36, 17 and 19, id 3 hides all six, and id 4 shows 18 and 17.
			Label1.Item(15).Visible = True
			Label1.Item(16).Visible = True
			Label1.Item(18).Visible = True
			Label1.Item(36).Visible = False
			Label1.Item(17).Visible = True
			Label1.Item(19).Visible = True

			' Id 1 shows the account, period and deal filters but not Status3. Id 2 swaps those
			' three filters for Status3. Id 3 hides the whole filter row.
			accountCd3_Combo.Visible = True
			Period3_Combo.Visible = True
			Deal3_Combo.Visible = True
			Status3_Combo.Visible = False
			Sort3_Combo.Visible = True
			meigara_search_code3_Text.Visible = True

			' Deal34 and Sort34 are shown only in the id 4 branch. Every other branch hides them.
			Deal34_Combo.Visible = False
			Sort34_Combo.Visible = False

            ' Enabled is set before the reset to item 0 below, so that item 0 ends up checked in
            ' every branch.
            Deal_Option.Item(2).Enabled = True
            Deal2_Option.Item(3).Enabled = True

            ' Setting Checked to a new value raises CheckedChanged, so these two lines also run
            ' Deal_Option_CheckedChanged and Deal2_Option_CheckedChanged.
            Deal_Option.Item(0).Checked = True
            Deal2_Option.Item(0).Checked = True

			' For id 1 the button is shown only when administratorpasscheck is set and is
			' otherwise left as it was. The other three branches always hide it.
			If administratorpasscheck Then
				Login_Button2.Visible = True
			Else
			End If
		ElseIf Company_Option.Item(1).Checked = True Then '  1 松井
			calvafencompanyid = 2
			CalvafencompanyidCharacter = calvafencompanyid & "_"
			LoginId_Text.Item(0).Visible = False
			LoginId_Text.Item(1).Visible = True
			LoginId_Text.Item(2).Visible = False
			LoginId_Text.Item(3).Visible = False
			LoginPassWord_Text.Item(0).Visible = False
			LoginPassWord_Text.Item(1).Visible = True
			LoginPassWord_Text.Item(2).Visible = False
			LoginPassWord_Text.Item(3).Visible = False
			DealPassWord_Text.Item(0).Visible = False
			DealPassWord_Text.Item(1).Visible = True
			DealPassWord_Text.Item(2).Visible = False
			DealPassWord_Text.Item(3).Visible = False
			Label1.Item(15).Visible = False
			Label1.Item(16).Visible = False
			Label1.Item(18).Visible = False
			Label1.Item(36).Visible = True
			Label1.Item(17).Visible = True
			Label1.Item(19).Visible = True

			accountCd3_Combo.Visible = False
			Period3_Combo.Visible = False
			Deal3_Combo.Visible = False
			Status3_Combo.Visible = True
			Sort3_Combo.Visible = True
			meigara_search_code3_Text.Visible = True
			Deal34_Combo.Visible = False
			Sort34_Combo.Visible = False
            Deal_Option.Item(2).Enabled = True
            Deal2_Option.Item(3).Enabled = True
            Deal_Option.Item(0).Checked = True
            Deal2_Option.Item(0).Checked = True

			Login_Button2.Visible = False
		ElseIf Company_Option.Item(2).Checked = True Then '  2JOINVEST
			calvafencompanyid = 3
			CalvafencompanyidCharacter = calvafencompanyid & "_"
			LoginId_Text.Item(0).Visible = False
			LoginId_Text.Item(1).Visible = False
			LoginId_Text.Item(2).Visible = True
			LoginId_Text.Item(3).Visible = False
			LoginPassWord_Text.Item(0).Visible = False
			LoginPassWord_Text.Item(1).Visible = False
			LoginPassWord_Text.Item(2).Visible = True
			LoginPassWord_Text.Item(3).Visible = False
			DealPassWord_Text.Item(0).Visible = False
			DealPassWord_Text.Item(1).Visible = False
			DealPassWord_Text.Item(2).Visible = True
			DealPassWord_Text.Item(3).Visible = False

			Label1.Item(15).Visible = False
			Label1.Item(16).Visible = False
			Label1.Item(18).Visible = False
			Label1.Item(36).Visible = False
			Label1.Item(17).Visible = False
			Label1.Item(19).Visible = False

			accountCd3_Combo.Visible = False
			Period3_Combo.Visible = False
			Deal3_Combo.Visible = False
			Status3_Combo.Visible = False
			Sort3_Combo.Visible = False
			meigara_search_code3_Text.Visible = False

			Deal34_Combo.Visible = False
			Sort34_Combo.Visible = False
            ' Id 3 disables the third Deal_Option and the fourth Deal2_Option, the futures choices
            ' that the other handlers test. Checking item 0 right after means an option that was
            ' just disabled cannot stay selected.
            Deal_Option.Item(2).Enabled = False
            Deal2_Option.Item(3).Enabled = False
            Deal_Option.Item(0).Checked = True
            Deal2_Option.Item(0).Checked = True
			Login_Button2.Visible = False
		ElseIf Company_Option.Item(3).Checked = True Then ' 3 Kabu.com
			calvafencompanyid = 4
			CalvafencompanyidCharacter = calvafencompanyid & "_"
			LoginId_Text.Item(0).Visible = False
			LoginId_Text.Item(1).Visible = False
			LoginId_Text.Item(2).Visible = False
			LoginId_Text.Item(3).Visible = True
			LoginPassWord_Text.Item(0).Visible = False
			LoginPassWord_Text.Item(1).Visible = False
			LoginPassWord_Text.Item(2).Visible = False
			LoginPassWord_Text.Item(3).Visible = True
			DealPassWord_Text.Item(0).Visible = False
			DealPassWord_Text.Item(1).Visible = False
			DealPassWord_Text.Item(2).Visible = False
			DealPassWord_Text.Item(3).Visible = True

			Label1.Item(15).Visible = False
			Label1.Item(16).Visible = False
			Label1.Item(18).Visible = True
			Label1.Item(36).Visible = False
			Label1.Item(17).Visible = True
			Label1.Item(19).Visible = False

			accountCd3_Combo.Visible = False
			Period3_Combo.Visible = False
			Deal3_Combo.Visible = False
			Status3_Combo.Visible = True
			Sort3_Combo.Visible = False
			meigara_search_code3_Text.Visible = False

			' The id 4 branch shows Status3 together with Deal34 and Sort34 in place of the other
			' filters.
			Deal34_Combo.Visible = True
			Sort34_Combo.Visible = True

            Deal_Option.Item(2).Enabled = True
            Deal2_Option.Item(3).Enabled = True

            Deal_Option.Item(0).Checked = True
            Deal2_Option.Item(0).Checked = True
			Login_Button2.Visible = False
		Else

		End If
		' Runs after every branch, including the one where no option is checked.
		subChangeCaption()
	End Sub


	''' <summary>
	''' Chooses cash (item 0), margin (item 1) or futures (any other item). It relabels the capacity
	''' caption and the unit captions and swaps Frame3 and Futures_Frame. In the futures case it
	''' also picks an order market from the time of day and may preselect a futures option.
	''' </summary>
	Private Sub Deal_Option_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Deal_Option.CheckedChanged
		Dim sqevening_positionN As Integer
		Dim sqevening_negaN As Integer
		Dim i As Integer
		sqevening_positionN = 0
		sqevening_negaN = 0
		' The old capacity figure is cleared and new-order controls are disabled before the labels
		' change, so a value read for one deal type never shows under another's caption.
		yoryoku_Label.Text = ""
		new_order_deal_enablefalse()

		' Items 0 and 1 differ only in the capacity caption. Both keep the stock frame and the
		' share unit text.
		If Deal_Option.Item(0).Checked Then
			yoryoku_LabelLabel.Text = "購買余力："
			Label1.Item(1).Text = "株"
			Label1.Item(2).Text = "単元株数："

			Futures_Frame.Visible = False
			Frame3.Visible = True
		ElseIf Deal_Option.Item(1).Checked Then 
			yoryoku_LabelLabel.Text = "信用余力："
			Futures_Frame.Visible = False
			Frame3.Visible = True
			Label1.Item(1).Text = "株"
			Label1.Item(2).Text = "単元株数："
		Else
			yoryoku_LabelLabel.Text = "先物余力："
			Frame3.Visible = False
			Futures_Frame.Visible = True


			' Both sides are zero-padded "HH:mm" strings, so string comparison matches clock
			' order. After 05:30 up to and including 15:30 gives index 0, and any other time gives
			' index 1.
			If Format(TimeOfDay, "HH:mm") > "05:30" And Format(TimeOfDay, "HH:mm") <= "15:30" Then
				OrderMarket_Combo.SelectedIndex = 0
			Else
				OrderMarket_Combo.SelectedIndex = 1
				' The Friday check runs only outside that window and only in months 3, 6, 9 and
				' 12, where the month number mod 3 is 0.
				If CInt(Format(Now, "MM")) Mod 3 = 0 Then
					' Weekday uses Sunday as day 1 by default, so 6 is Friday. This loop counts
					' the Fridays from the 1st up to today.
					For i = 1 To CInt(Format(Now, "dd")) Step 1
						'UPGRADE_WARNING: VB の VarType の新しい値に Weekday が含まれました。この値に対する案件をアップグレード ウィザードで追加する必要があるか確認してください。 1167EFD0-62D9-4BC1-856C-1ADD307E1FA9 をクリックしてください。
						If Weekday("" & Format(Now, "yyyy/MM") & "/" & Format(i, "00") & "") = 6 Then
							sqevening_positionN = sqevening_positionN + 1
						Else
						End If
					Next 
					' This loop runs one day further, to tomorrow. IsDate skips a day past the
					' month's end, such as the 31st of a 30-day month.
					For i = 1 To CInt(Format(Now, "dd")) + 1 Step 1
						'UPGRADE_WARNING: VB の VarType の新しい値に Weekday が含まれました。この値に対する案件をアップグレード ウィザードで追加する必要があるか確認してください。 1167EFD0-62D9-4BC1-856C-1ADD307E1FA9 をクリックしてください。
						If IsDate("" & Format(Now, "yyyy/MM") & "/" & Format(i, "00") & "") Then
							'UPGRADE_WARNING: VB の VarType の新しい値に Weekday が含まれました。この値に対する案件をアップグレード ウィザードで追加する必要があるか確認してください。 1167EFD0-62D9-4BC1-856C-1ADD307E1FA9 をクリックしてください。
							If Weekday("" & Format(Now, "yyyy/MM") & "/" & Format(i, "00") & "") = 6 Then
								sqevening_negaN = sqevening_negaN + 1
							Else
							End If
						Else
						End If
					Next 

					' The counts are 1 and 2 only when tomorrow is the month's second Friday. For
					' example, if the first Friday is the 3rd, on the 9th the first count is 1 and
					' the second is 2, because the 10th is a Friday.
					If sqevening_positionN = 1 And sqevening_negaN = 2 Then
						' Only company ids 1 and 4 get the second futures option preselected and
						' the flag set.
						If calvafencompanyid = 1 Or calvafencompanyid = 4 Then
							Futures_Option.Item(1).Checked = True
							'UPGRADE_WARNING: オブジェクト sqevening をデフォルト プロパティに解決できませんでした。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
							sqevening = True
						Else
						End If
					Else
					End If
				Else
				End If
			End If
			' The futures unit text replaces the share unit text set by the other two branches.
			Label1.Item(1).Text = "枚"
			Label1.Item(2).Text = "単元枚数："
		End If

	End Sub

    ''' <summary>
    ''' Item 3 switches the position panel to futures and contract units, and any other item
    ''' switches it to stock. Position-order controls are reset first, the same as when the account
    ''' combo changes.
    ''' </summary>
    Private Sub Deal2_Option_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Deal2_Option.CheckedChanged
        position_order_deal_enablefalse()
        position_order_deal_visiblefalse()

        If Deal2_Option.Item(3).Checked Then
            Frame25.Visible = False
            Futures2_Frame.Visible = True
            Label1.Item(29).Text = "枚"
            Label1.Item(28).Text = "単元枚数："
        Else
            Frame25.Visible = True
            Futures2_Frame.Visible = False
            Label1.Item(29).Text = "株"
            Label1.Item(28).Text = "単元株数："
        End If
    End Sub
	'UPGRADE_WARNING: イベント End_Command.Click はトリガされる可能性があります。これは Form イニシャライザ内に示されています。
	Private Sub End_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles End_Command.Click

		Me.Close()

	End Sub

    ''' <summary>
    ''' Startup order matters here: paths and folders come first, then the flag reset, then the
    ''' settings reads, each just before the check routine that follows it. The password check runs
    ''' last, and startcheck runs in every branch of it.
    ''' </summary>
    Private Sub deal_Form_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim cRadom As New Random()
        apppath = My.Application.Info.DirectoryPath
        'UPGRADE_WARNING: また、初期化子を持つ文字列が、異なるスコープのすべての文字列と共有されます。 1E38D0AD-3E75-4634-A895-CA9B84444BF7 をクリックしてください。
        If VB.Right(apppath, 1) <> "\" Then
            ' Every later path is built by appending a name to apppath, so a missing trailing
            ' backslash would join the folder and file names into one.
            apppath = apppath & "\"
        End If
        EvaluationPath = apppath
        '//////////////////////////////////////////////////////////////////////////////////////////
        Dim evaluation_day As String 'evaluation_day

        ' Any evaluation_day.txt left from an earlier run is deleted at each start.
        evaluation_day = apppath & "evaluation_day.txt"
        'UPGRADE_WARNING: Dir に新しい動作があります。 -1087B077-9D3A-46B2-B397-EA38E64E2B8E をクリックしてください。
        If Dir(evaluation_day) <> "" Then
            'UPGRADE_WARNING: Dir に新しい動作があります。 -1087B077-9D3A-46B2-B397-EA38E64E2B8E をクリックしてください。
            Kill(evaluation_day)
        Else
        End If
        EvaluationOldDataPath = apppath & "EvaluationOldData\"
        'Evaluation
        If System.IO.Directory.Exists(EvaluationOldDataPath) = True Then
        Else
            ' Created only when missing, so data already in the folder is kept.
            System.IO.Directory.CreateDirectory(EvaluationOldDataPath)
        End If
        '//////////////////////////////////////////////////////////////////////////////////////////
        EvaluationCurrentOldDataPath = apppath & "old\EvaluationCurrentOldData\"
        'Evaluation
        If System.IO.Directory.Exists(EvaluationCurrentOldDataPath) = True Then
        Else
            ' CreateDirectory also creates the intermediate "old" folder when it does not exist.
            System.IO.Directory.CreateDirectory(EvaluationCurrentOldDataPath)
        End If
        '//////////////////////////////////////////////////////////////////////////////////////////
        TimerAction = False
        ' These shared flags and counters are reset on every load, so nothing carries over from an
        ' earlier session in the same process.
        trialpasscheck = False
        OrderSuccess = False
        AutodealExecution = False
        TickDataSimulationLogin = False
        LogoutControlActionStop = False
        JoinvestFtLogin = False
        YoryokuMailSend = False
        MailStop = False
        PositionOrderRetryCount = 0
        SameBeforeStatusidCount = 0
        GetPostoHttpCount = 0
        RetryTimeMagn = 1
        autologoutcntrollasttime = Now()
        AutoDealMsgControl = False
        PaymentDivision = False
        DDEretry = False
        DdeErrorcount = 0
        EvaluationSystemName = ""
        SaveDateTimePicker1 = Today
        SaveDateTimePicker2 = Today
        Intargetpath = False
        ' Random.Next(60) returns a value from 0 to 59.
        randomtime = cRadom.Next(60)
        ' A second instance doesn't open the auto-trade mailslot.
        If PrevInstance() Then
            MailslotNotOpen = True
        Else
            MailslotNotOpen = False
        End If
        TrialCompileMode = False
        search2_Command_Simulation = False
        nowdate = CDate("1960/03/30")
        '//////////////////////////////////////////////////////////////////////////////////////////
        lpszHelp = apppath & "Help\calvafenhelp.hlp"


        Call subPutDravatixRege(2)
        Call statusbar_init()
        GetLicence()

        ' The agent object is created only when calvafenagent is non-empty, names an existing
        ' file, and the agent server is installed. Agent_init below runs in every case.
        If calvafenagent <> "" And Dir(calvafenagent) <> "" And Dir("C:\Windows\Msagent\Agentsvr.exe") <> "" Then
            auto_Agent = New AgentObjects.Agent
            auto_Agent.Connected = True

        Else
        End If
        Agent_init()
        Call GetLoginPassword()

        ' Group 100 loads the administrator key and password from the store immediately before
        ' administratorcheck runs. Group 101 does the same for the analysis key and password
        ' before analysischeck.
        Call subGetDravatixRege(100)
        administratorcheck()

        Call subGetDravatixRege(101)
        analysischeck()


        '//////////////////////////////////////////////////////////////////////////////////////////
        Call subGetDravatixRege(4) ' ktecsystemdir
        Call ktecsystem()
        Call subGetDravatixRege(5)
        Call subGetDravatixRege(7)
        ' Value 0 selects the first DDE button and 1 selects the second. Any other stored value
        ' falls back to the first.
        If fxddeserverid = 0 Then
            DDE_RadioButton1.Checked = True
        ElseIf fxddeserverid = 1 Then
            DDE_RadioButton2.Checked = True
        Else
            DDE_RadioButton1.Checked = True
        End If
        CorrectionAtTime()
        OperatorComboini()
        ErrorComboini()
        TrackBarini()
        '//////////////////////////////////////////////////////////////////////////////////////////

        Call subPassCheck(0)




        ' Every path calls startcheck. Only the administrator path skips initvisiblefalse.
        If administratorpasscheck Then
            startcheck()

        Else
            If calvafenpasscheck Then
                initvisiblefalse()
                startcheck()
            ElseIf calvafencontinue = True Then
                initvisiblefalse()
                startcheck()
            ElseIf trialpasscheck Then
                initvisiblefalse()
                startcheck()
            Else
                initvisiblefalse()
                startcheck()
                ' When none of the password, continuation or trial flags is set, this is the only
                ' branch that disables the login button.
                login_Command.Enabled = False
            End If
        End If
        ' getButton_Click is called directly only when NTPInterval evaluates as True and the
        ' administrator flag is set.
        If NTPInterval Then
            If administratorpasscheck Then
                getButton_Click(getButton, New System.EventArgs())
            Else
            End If
        Else
        End If

        Call subGetDravatixRege(50)
        ' The stored default "0" converts to False, which gives the "monthly contract month
        ' disabled" caption.
        If MonthlyContractMonth Then
            Futures_Frame.Text = "先物区分（マンスリー限月は有効）"
        Else
            Futures_Frame.Text = "先物区分（マンスリー限月は無効）"
        End If
        subFtInfomationFileDelete()

        ' The tooltip describes the two right-click modifier combinations on the evaluation
        ' button: a free evaluation period and an evaluation period for a specified date.
        ToolTip1.SetToolTip(evaluation_Command, "｛SHIFT｝＋｛CTRL｝＋ 右クリック：評価期間（任意）" & vbNewLine & "｛CTRL｝＋｛ALT｝＋ 右クリック：評価期間（指定日）")

    End Sub

    'CalvaFenアドイン設定読込　sub_get_setting
    Private Sub subGetDravatixRege(ByRef Index As Short)
        ' Each case reads one group of values from the VB settings store under application
        ' "DRAVATIX", and a missing key returns the given default. Index 2 has no case, so a call
        ' with it reads nothing.
        Select Case Index
            ' Where the default is Format(Today), a missing key reads as today's date in
            ' "yyyy/MM/dd" form.
            Case 0
                calvafenstartdate = GetSetting("DRAVATIX", "Addin", "CalvaFenStartDate", Format(Today, "yyyy/MM/dd"))
                eccipherautodate = GetSetting("DRAVATIX", "Addin", "EcCipherAutoDate", "")

                calvafenstartversion = GetSetting("DRAVATIX", "Addin", "CalvaFenStartVersion", Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00") & "." & Format(TimeOfDay, "ss"))
                eccipherautoversion = GetSetting("DRAVATIX", "Addin", "EcCipherAutoVersion", "")

                calvafenday = GetSetting("DRAVATIX", "Addin", "CalvaFenDay", "")
                calvafenagent = GetSetting("DRAVATIX", "Addin", "CalvaFenAgent", "")

                calvafencontinuationpassword = GetSetting("DRAVATIX", "Addin", "CalvaFenContinuationPassWord", "")

            Case 1
                ' The default "1" is the first company, which matches option 0 in
                ' Company_Option_CheckedChanged.
                calvafencompanyid = GetSetting("DRAVATIX", "Addin", "CalvaFenCompanyId", CStr(1))

                LoginId_Text.Item(0).Text = GetSetting("DRAVATIX", "Addin", "RakutenLoginId", "")
                LoginPassWord_Text.Item(0).Text = GetSetting("DRAVATIX", "Addin", "RakutenLoginPassWord", "")
                DealPassWord_Text.Item(0).Text = GetSetting("DRAVATIX", "Addin", "RakutenDealPassWord", "")

                LoginId_Text.Item(1).Text = GetSetting("DRAVATIX", "Addin", "MatsuiLoginId", "")
                LoginPassWord_Text.Item(1).Text = GetSetting("DRAVATIX", "Addin", "MatsuiLoginPassWord", "")
                DealPassWord_Text.Item(1).Text = GetSetting("DRAVATIX", "Addin", "MatsuiDealPassWord", "")

                LoginId_Text.Item(2).Text = GetSetting("DRAVATIX", "Addin", "JoinvestLoginId", "")
                LoginPassWord_Text.Item(2).Text = GetSetting("DRAVATIX", "Addin", "JoinvestLoginPassWord", "")
                DealPassWord_Text.Item(2).Text = GetSetting("DRAVATIX", "Addin", "JoinvestDealPassWord", "")

                LoginId_Text.Item(3).Text = GetSetting("DRAVATIX", "Addin", "KabudotcomLoginId", "")
                LoginPassWord_Text.Item(3).Text = GetSetting("DRAVATIX", "Addin", "KabudotcomLoginPassWord", "")
                DealPassWord_Text.Item(3).Text = GetSetting("DRAVATIX", "Addin", "KabudotcomDealPassWord", "")

                ' Each broker's site, by company id; the default is the broker's own host.
                BrokerUrl(1) = GetSetting("DRAVATIX", "Addin", "CalvaFenBrokerUrl1", "https://member.rakuten-sec.co.jp")
                BrokerUrl(2) = GetSetting("DRAVATIX", "Addin", "CalvaFenBrokerUrl2", "https://www.deal.matsui.co.jp")
                BrokerUrl(3) = GetSetting("DRAVATIX", "Addin", "CalvaFenBrokerUrl3", "https://nomura.sprint.simplex-tech.co.jp")
                BrokerUrl(4) = GetSetting("DRAVATIX", "Addin", "CalvaFenBrokerUrl4", "https://s20.si1.kabu.co.jp")


            Case 3

                ktecanalysisandcalvafendate = GetSetting("DRAVATIX", "Addin", "DravatixAnalysisAndCalvaFenDate", Format(Today, "yyyy/MM/dd"))
                ' Unlike the line before, this key is read from the "Common" section, not "Addin".
                eccipherktecanalysisautodate = GetSetting("DRAVATIX", "Common", "EcCipherDravatixAnalysisAutoDate", Format(Today, "yyyy/MM/dd"))

            Case 4
                ktecsystemdir = GetSetting("DRAVATIX", "Addin", "DravatixSystemDir", "")
            Case 5
                Mail_Server_TextBox.Text = GetSetting("DRAVATIX", "Addin", "CalvaFenMailServer", "")
                ' The default port is 25, the standard SMTP port.
                Mail_Port_TextBox.Text = GetSetting("DRAVATIX", "Addin", "CalvaFenMailPort", "25")
                Mail_Send_TextBox.Text = GetSetting("DRAVATIX", "Addin", "CalvaFenMailSend", "")
                Mail_Receive_TextBox.Text = GetSetting("DRAVATIX", "Addin", "CalvaFenMailReceive", "")
                Mail_Login_TextBox.Text = GetSetting("DRAVATIX", "Addin", "CalvaFenMailLogin", "")
                Mail_Pass_TextBox.Text = GetSetting("DRAVATIX", "Addin", "CalvaFenMailPass", "")
                ' Saved encrypted (DPAPI, Base64); a password saved before that is read as it stands.
                Try
                    ' Base64 decoding, then DPAPI Unprotect for the current user with no extra
                    ' entropy, then UTF-8 decoding. FromBase64String throws on text that is not
                    ' Base64, and Unprotect throws on data not protected for this user. In either
                    ' case the catch leaves the box holding what GetSetting returned.
                    Mail_Pass_TextBox.Text = System.Text.Encoding.UTF8.GetString(System.Security.Cryptography.ProtectedData.Unprotect(Convert.FromBase64String(Mail_Pass_TextBox.Text), Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser))
                Catch ex As Exception
                End Try
            Case 6
                NTPhostid = GetSetting("DRAVATIX", "Addin", "CalvaFenNTPhostid", "8")
                ' Both defaults are strings, which Option Strict Off converts to the variables'
                ' types.
                NTPInterval = GetSetting("DRAVATIX", "Addin", "CalvaFenNTPInterval", "120")
            Case 7
                fxddeserverid = GetSetting("DRAVATIX", "Addin", "CalvaFenfxddeserverid", "0")
                fxsimbleusd = GetSetting("DRAVATIX", "Addin", "CalvaFenfxsimbleusd", "USDJPY_")
                fxsimbleeur = GetSetting("DRAVATIX", "Addin", "CalvaFenfxsimbleeur", "EURJPY_")
                fxsimbledj30m = GetSetting("DRAVATIX", "Addin", "CalvaFenfxsimbledj30m", "DJ30m")
            Case 50
                ' The default "0" converts to False.
                MonthlyContractMonth = GetSetting("DRAVATIX", "Addin", "MonthlyContractMonth", "0")
            Case 100
                ' Groups 100 and 101 read only the "Common" section.
                ktecstartdate = GetSetting("DRAVATIX", "Common", "DravatixStartDate", "")

                administratorpasskey = GetSetting("DRAVATIX", "Common", "AdministratorPassKey", "")
                administratorpassword = GetSetting("DRAVATIX", "Common", "AdministratorPassWord", "")
            Case 101
                analysispasskey = GetSetting("DRAVATIX", "Common", "AnalysisPassKey", "")
                analysispassword = GetSetting("DRAVATIX", "Common", "AnalysisPassWord", "")
        End Select
    End Sub

    ''' <summary>
    ''' Adds nothing of its own: it passes both arguments straight to Process.
    ''' </summary>
    Private Sub Decipher(ByRef text_Renamed As String, ByRef analysisid As String)
        Call Process(text_Renamed, analysisid) 'decipher処理（解読）
    End Sub

End Class
