' Sets up the trading form's settings screens and sends notification mail. At start-up the helpers
' fill combo boxes and reload stored settings through subGetDravatixRege. GetLoginPassword
' deciphers saved login fields in place, and GetLicence writes enciphered licence fields back on
' the first run. Agent_init loads a desktop character only when its file and server exist, and
' Agent_Speak uses it and logs each line to a daily file. Contract_Mail_Send turns a
' comma-separated order record into a numbered mail, while Contract_Mail_Send2 sends a given title
' and body; both read the same server, port and address boxes.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.Compatibility
Imports System.Net.Mail

Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Prepares the watch grid first and then the three order screens (new order, settlement, order
    ''' list), in that order.
    ''' </summary>
    Private Sub startcheck()
        '監視銘柄のキャプションを設定する
        scrollgrid_init()


        '建新規
        new_order_form_init()

        '決済 (建を決済する画面）
        position_order_form_init()

        '注文一覧 (注文の状態を表示し、取消ができる）
        request_list_form_init()

    End Sub
	
	''' <summary>
	''' Fills the time-server list and titles the time-correction group from the stored settings.
	''' </summary>
	Private Sub CorrectionAtTime()
		
		Dim ret As Short
		
		' Loads the stored settings before NTPhostid and NTPInterval are read below, so the list
		' selection and title reflect saved values.
		subGetDravatixRege(6)
		
		'ホスト名
		Me.hostBox.Items.Clear()
		' A fixed list of eleven hosts, so the position in this list is the stored host id.
		Me.hostBox.Items.Add("localhost")
		Me.hostBox.Items.Add("gpsntp.miz.nao.ac.jp")
		Me.hostBox.Items.Add("ntp.nc.u-tokyo.ac.jp")
		Me.hostBox.Items.Add("ntp2.tohoku.ac.jp")
		Me.hostBox.Items.Add("ntp.tut.ac.jp")
		Me.hostBox.Items.Add("eagle.center.osakafu-u.ac.jp")
		Me.hostBox.Items.Add("ntp.nasa.gov")
		Me.hostBox.Items.Add("time-nw.nist.gov")
        Me.hostBox.Items.Add("ntp1.jst.mfeed.ad.jp")
        Me.hostBox.Items.Add("time.windows.com")
        Me.hostBox.Items.Add("ns.hiroshima-u.ac.jp")

        ' NTPhostid must lie between 0 and 10 (the eleven entries above); a WinForms list throws
        ' on any other index except -1.
        Me.hostBox.SelectedIndex = NTPhostid
		' An interval of 0 means no periodic correction, so the title says so instead of showing
		' "0 minutes".
		If NTPInterval <> 0 Then
			Me.GroupBox2.Text = "時刻補正情報（時刻補正間隔：" & NTPInterval & "分)"
		Else
			Me.GroupBox2.Text = "時刻補正情報（時刻補正無し)"
		End If
		
	End Sub
	''' <summary>
	''' Lists the five comparison operators and selects the first, "equal", by default; other code
	''' reads the choice as a position in this order.
	''' </summary>
	Private Sub OperatorComboini()
        OperatorComboBox.Items.Clear()
		OperatorComboBox.Items.Add("＝（等しい）")
		OperatorComboBox.Items.Add("＞＝（以上）")
		OperatorComboBox.Items.Add("＜＝（以下）")
		OperatorComboBox.Items.Add("＞（超過）")
		OperatorComboBox.Items.Add("＜（未満）")
		
        OperatorComboBox.SelectedIndex = 0
		
	End Sub
	''' <summary>
	''' Lists the fixed notification messages a user can pick from.
	''' </summary>
	Private Sub ErrorComboini()
		ErrorComboBox.Items.Clear()
		ErrorComboBox.Items.Add("マーケットスピードがサーバ切断によりログアウトしました。")
		ErrorComboBox.Items.Add("自動売買システムの準備が完了しました。")
		ErrorComboBox.Items.Add("実行時エラーにより、株てくてくが異常終了しました。")
		ErrorComboBox.Items.Add("リアルタイム株価取得を行うため、ＲＳＳの接続処理を行っています。")
		
		' Index -1 leaves no message selected until the user picks one.
		ErrorComboBox.SelectedIndex = - 1
	End Sub
	Private Sub TrackBarini()
		
		' The value must lie within the bar's Minimum and Maximum, or the setter throws.
		TrackBar1.Value = 2
		
	End Sub
	
	''' <summary>
	''' Restores the saved broker choice and the four accounts' login id, login password and trade
	''' password, deciphering each field in place.
	''' </summary>
	Private Sub GetLoginPassword()
		
		Dim ptr As String
		Dim key As String
		
		subGetDravatixRege(1)
		
		' calvafencompanyid counts from 1 while the option array counts from 0. subGetDravatixRege(1)
		' must run first so the id and the stored text fields are loaded.
		Company_Option(calvafencompanyid - 1).Checked = True
		
		' Each field is passed to Decipher through ptr and read back from ptr, so Decipher returns
		' its result in that same variable; the same pattern repeats for accounts 0 to 3.
		ptr = LoginId_Text(0).Text
		key = "calvafen"
		Decipher(ptr, key)
		LoginId_Text(0).Text = ptr
		ptr = LoginPassWord_Text(0).Text
		key = "calvafen"
		Decipher(ptr, key)
		LoginPassWord_Text(0).Text = ptr
		ptr = DealPassWord_Text(0).Text
		key = "calvafen"
		Decipher(ptr, key)
		DealPassWord_Text(0).Text = ptr
		
		ptr = LoginId_Text(1).Text
		key = "calvafen"
		Decipher(ptr, key)
		LoginId_Text(1).Text = ptr
		ptr = LoginPassWord_Text(1).Text
		key = "calvafen"
		Decipher(ptr, key)
		LoginPassWord_Text(1).Text = ptr
		ptr = DealPassWord_Text(1).Text
		key = "calvafen"
		Decipher(ptr, key)
		DealPassWord_Text(1).Text = ptr
		
		
		ptr = LoginId_Text(2).Text
		key = "calvafen"
		Decipher(ptr, key)
		LoginId_Text(2).Text = ptr
		ptr = LoginPassWord_Text(2).Text
		key = "calvafen"
		Decipher(ptr, key)
		LoginPassWord_Text(2).Text = ptr
		ptr = DealPassWord_Text(2).Text
		key = "calvafen"
		Decipher(ptr, key)
		DealPassWord_Text(2).Text = ptr
		
		ptr = LoginId_Text(3).Text
		key = "calvafen"
		Decipher(ptr, key)
		LoginId_Text(3).Text = ptr
		ptr = LoginPassWord_Text(3).Text
		key = "calvafen"
		Decipher(ptr, key)
		LoginPassWord_Text(3).Text = ptr
		ptr = DealPassWord_Text(3).Text
		key = "calvafen"
		Decipher(ptr, key)
		DealPassWord_Text(3).Text = ptr
		
		
		' Runs after all twelve fields are deciphered and the broker option is set.
		subChangeCaption()
		
	End Sub
	
	''' <summary>
	''' Shows an enciphered user code built from the start date and version, and on the first run
	''' stores enciphered copies of them.
	''' </summary>
	Private Sub GetLicence()
		
		Dim ptr As String
		Dim key As String
		Dim bOK As Boolean
		
		Dim strToken(100) As String
		Dim numToken As Short
		
		Dim pos As Short
		Dim datestr As String
		Dim versionstr As String
		
		pos = 0
		' Group 0 supplies calvafenstartdate, calvafenstartversion and the stored cipher fields
		' tested below.
		subGetDravatixRege(pos)
		
		' token fills the array from index 1, so a date with three slash-separated parts gives
		' strToken(1) to (3), joined with no separator.
		Call token(calvafenstartdate, "/", strToken, numToken)
		datestr = strToken(1) & strToken(2) & strToken(3)
		' The version must have four dot-separated parts; they are appended after the date parts,
		' giving one digit string to encipher.
		Call token(calvafenstartversion, ".", strToken, numToken)
		datestr = datestr & strToken(1) & strToken(2) & strToken(3) & strToken(4)
		
		key = "calvafen"
		' Encipher, like Decipher, returns its result in the variable passed in.
		Encipher(datestr, key)
		
		user_Text.Text = datestr
		
		' Both stored fields empty marks a first start; once stored, later starts skip this block
		' and keep the first values.
		If eccipherautodate = "" And eccipherautoversion = "" Then
			'初めての起動
			
			If TrialCompileMode Then ptr = "" Else ptr = calvafenstartdate
			' In trial builds an empty text is enciphered instead of the real date and version.
			key = "calvafencipher"
			Encipher(ptr, key)
			eccipherautodate = ptr
			If TrialCompileMode Then ptr = "" Else ptr = calvafenstartversion
			key = "calvafencipher"
			Encipher(ptr, key)
			eccipherautoversion = ptr
			pos = 0
			subPutDravatixRege(pos)
			
			' calvafenday is keyed by start date plus version, so changing either later would
			' change how it deciphers.
			If calvafenday = "" Then
				
				If TrialCompileMode Then ptr = "" Else ptr = "1960/03/30"
				key = calvafenstartdate & calvafenstartversion
				Encipher(ptr, key)
				calvafenday = ptr
				pos = 0
				subPutDravatixRege(pos)
				
				
			Else
			End If
		Else
		End If
		
	End Sub
	
	''' <summary>
	''' Loads the desktop character only when a path is set, the file exists, the agent server
	''' program exists and the extension is acs.
	''' </summary>
	Private Sub Agent_init()
		
		Dim ret As Integer
		Dim FileName As String
		Dim FileHandle As Short
		Dim ptr As String
		Dim charId As String
		
		Dim strToken(100) As String
		Dim numToken As Short
		
		Agent_Text.Text = calvafenagent
		' Cleared first so a failed or skipped load leaves Agent_Speak silent.
		calvafenagentload = False
		
		If calvafenagent <> "" And Dir(calvafenagent) <> "" And Dir("C:\Windows\Msagent\Agentsvr.exe") <> "" Then
			Call token(calvafenagent, ".", strToken, numToken)
			' Only the last dot-separated part is checked, and only all-lower or all-upper "acs"
			' matches: "char.acs" loads, "char.Acs" does not.
			If strToken(numToken) = "acs" Or strToken(numToken) = "ACS" Then
				auto_Agent.Characters.Load("Agentid", calvafenagent)
				
				calvafenagentload = True
			End If
		End If
	End Sub
	
	''' <summary>
	''' Shows the character at the form's top-left corner, plays an announce motion, speaks, waves,
	''' hides, then logs the text.
	''' </summary>
	Private Sub Agent_Speak(ByRef Speaktext As String)
		
		Dim ret As Integer
		Dim FileHandle As Short
		Dim FileName As String
		Dim rwttext As String
		
		' Nothing runs in tick-data simulation, when speech is stopped, or when no character
		' loaded.
		If calvafenagentload = True And TickDataSimulationMode = False And AgentSpeakStop = False Then
			auto_Agent.Characters.Item("Agentid").Left = Me.Left
			auto_Agent.Characters.Item("Agentid").Top = Me.Top
			auto_Agent.Characters.Item("Agentid").Show()
			auto_Agent.Characters.Item("Agentid").Play("Announce")
			' An empty text skips only Speak; the motions still play and an empty line is still
			' logged.
			If Speaktext = "" Then
            Else
                auto_Agent.Characters.Item("Agentid").Speak(Speaktext)
            End If
            auto_Agent.Characters.Item("Agentid").Play("Wave")
            auto_Agent.Characters.Item("Agentid").Hide()

            FileHandle = FreeFile()
            ' One log file per day; each line is the timestamp, a comma, then the spoken text.
            FileName = apppath & "Agent_Speak_" & Format(Now, "yyyyMMdd") & ".txt"
            rwttext = Format(Now, "yyyyMMdd HH:mm:ss") & "," & Speaktext
            FileOpen(FileHandle, FileName, OpenMode.Append, OpenAccess.Write)
            PrintLine(FileHandle, rwttext)
            FileClose(FileHandle)

        End If

    End Sub

    ''' <summary>
    ''' Finds the system number in the system list file and returns its name and number in brackets,
    ''' or an empty string when the file or number is absent.
    ''' </summary>
    Private Function fncGetSystemName(ByVal systemno As Integer) As String
        Dim dealsystemname As String
        Dim strToken(100) As String
        Dim tokenCount As Short
        Dim FileHandle As Integer
        Dim FileName As String
        Dim FileBuffer As String

        fncGetSystemName = ""
        dealsystemname = ""
        FileName = apppath & "リアルタイム自動売買システム.txt"
        ' Dir returns an empty string when the file does not exist, so the empty result is
        ' returned.
        If Dir(FileName) <> "" Then
            FileHandle = FreeFile()
            FileOpen(FileHandle, FileName, OpenMode.Input, OpenAccess.Read)

            Do Until (EOF(FileHandle))
                FileBuffer = LineInput(FileHandle)
                Call token(FileBuffer, ",", strToken, tokenCount)
                ' Lines whose first field is not numeric, such as headers, are skipped.
                If IsNumeric(strToken(1)) Then
                    If systemno = CInt(strToken(1)) Then
                        ' For a line "3,Alpha,..." and systemno 3 the result is "（Alpha[3]）"; the
                        ' first matching line wins.
                        dealsystemname = "（" & strToken(2) & "[" & strToken(1) & "]）"
                        Exit Do
                    End If
                Else
                End If
            Loop
            FileClose(FileHandle)
        Else
        End If

        Return dealsystemname

    End Function

    ''' <summary>
    ''' Mails one order notice built from a comma-separated record; returncode is 0 on success or
    ''' skip, 4 when sending failed.
    ''' </summary>
    Private Sub Contract_Mail_Send(ByRef data As String, ByRef returncode As Integer)
        Dim strToken(100) As String
        Dim tokenCount As Short

        Dim MailToken(100) As String
        Dim MailtokenCount As Short

        Dim comToken(100) As String
        Dim comtokenCount As Short

        Dim FileHandle As Integer
        Dim FileBuffer As String
        Dim rBuffer As String
        Dim wBuffer As String
        Dim FileName As String

        Dim fileMultisystem As String
        Dim multisystem As String
        Dim company As String
        Dim ordersystem As String
        Dim systemSummary As String
        Dim compname As String
        Dim pcname As String
        Dim xpcompname As String
        Dim header As String
        Dim werror As String

        Dim bytSrcData() As Byte
        Dim strEncode As String
        Dim strSubject As String
        Dim strBody As String
        Dim maxDate As String
        Dim minDate As String
        Dim maxTime As String
        Dim minTime As String

        Dim smtp As SmtpClient
        Dim fromAddress As MailAddress
        Dim toAddress As MailAddress
        Dim mes As MailMessage
        Dim SmtpServer As String
        Dim SmtpPort As String
        Dim SmtpSecurePort As String
        Dim Dealsystemname As String
        Dim addsystemname As String

        werror = ""
        returncode = 0


        ' When mail is stopped, data is empty or any of the server, port, sender or receiver boxes
        ' is blank, or the port is "0", no mail is sent and returncode stays 0.
        If MailStop = False And Not String.IsNullOrEmpty(data) And Mail_Server_TextBox.Text <> "" And Mail_Port_TextBox.Text <> "" And _
            Mail_Port_TextBox.Text <> "0" And Mail_Send_TextBox.Text <> "" And _
            Mail_Receive_TextBox.Text <> "" Then

            smtp = New SmtpClient(Mail_Server_TextBox.Text)
            fromAddress = New MailAddress(Mail_Send_TextBox.Text, "株てくおーと", System.Text.Encoding.GetEncoding("iso-2022-jp"))
            toAddress = New MailAddress(Mail_Receive_TextBox.Text, Mail_Receive_TextBox.Text, System.Text.Encoding.GetEncoding("iso-2022-jp"))
            mes = New MailMessage()
            ' The port box holds "port" or "port,ssl": "587,1" gives port 587 with SSL, "25" gives
            ' port 25 and SmtpSecurePort "0".
            header = Mail_Port_TextBox.Text
            Call token(header, ",", MailToken, MailtokenCount)
            Mail_Port_TextBox.Text = header
            If MailtokenCount = 2 Then
                SmtpPort = MailToken(1)
                SmtpSecurePort = MailToken(2)
            Else
                SmtpPort = MailToken(1)
                SmtpSecurePort = "0"
            End If


            ' Record fields from index 1: 1 the time, 2 the order kind, 3 the multisystem number
            ' or trade kind, and up to 13 fields in all, which are copied into the body.
            Call token(data, ",", MailToken, MailtokenCount)
            fileMultisystem = apppath & "リアルタイム自動売買システム.txt"
            systemSummary = ""
            compname = ""
            pcname = ""
            company = ""
            xpcompname = ""
            Dealsystemname = ""
            addsystemname = ""
            ' A simulation order kind (characters 5 to 12 of field 2) gets a suffix of "１" for
            ' message ids 3 and 4 and "２" for ids 2 and 5.
            If Mid(MailToken(2), 5, 8) = "シミュレーション" And save_autodealdata_MsgId = 3 Then
                addsystemname = "１"
            ElseIf Mid(MailToken(2), 5, 8) = "シミュレーション" And save_autodealdata_MsgId = 4 Then
                addsystemname = "１"
            ElseIf Mid(MailToken(2), 5, 8) = "シミュレーション" And save_autodealdata_MsgId = 2 Then
                addsystemname = "２"
            ElseIf Mid(MailToken(2), 5, 8) = "シミュレーション" And save_autodealdata_MsgId = 5 Then
                addsystemname = "２"
            Else
                addsystemname = ""
            End If

            ' When the system list file exists, the line whose number matches field 3 supplies the
            ' system name, summary, broker and PC for the subject and body.
            If Dir(fileMultisystem) <> "" Then
                FileHandle = FreeFile()
                FileOpen(FileHandle, fileMultisystem, OpenMode.Input, OpenAccess.Read)
                Do Until (EOF(FileHandle))
                    FileBuffer = LineInput(FileHandle)
                    Call token(FileBuffer, ",", comToken, comtokenCount)
                    If IsNumeric(comToken(1)) Then
                        'マルチシステム名取り出し
                        multisystem = "マルチシステム番号：" & comToken(1)
                        ' Set for every numeric line, so when no line matches it holds the name
                        ' from the last numeric line; it is used only when a match set pcname.
                        Dealsystemname = comToken(2) & "[" & comToken(1) & "]"
                        If multisystem = MailToken(3) Then
                            'システム名取り
                            systemSummary = "システム名：" & comToken(2)
                            compname = "システム概要：" & comToken(5)
                            ' For broker ids 1 to 4 the file's broker field is replaced by the
                            ' name for that id; other ids keep the file's text.
                            If calvafencompanyid = 1 Then
                                comToken(3) = "楽天証券"
                            ElseIf calvafencompanyid = 2 Then
                                comToken(3) = "松井証券"
                            ElseIf calvafencompanyid = 3 Then
                                comToken(3) = "野村ネット証券"
                            ElseIf calvafencompanyid = 4 Then
                                comToken(3) = "カブドットコム証券"
                            Else
                            End If
                            pcname = "発注証券会社：" & comToken(3)
                            company = comToken(3)
                            xpcompname = "発注パソコン：" & comToken(4)
                            Exit Do
                        Else
                        End If
                    Else
                    End If

                Loop
                FileClose(FileHandle)
            Else
                ' Without the system list file the broker name comes from calvafencompanyid, and
                ' any value other than 2 to 4 falls back to the id-1 name.
                If calvafencompanyid = 1 Then
                    company = "楽天証券"
                ElseIf calvafencompanyid = 2 Then
                    company = "松井証券"
                ElseIf calvafencompanyid = 3 Then
                    company = "野村ネット証券"
                ElseIf calvafencompanyid = 4 Then
                    company = "カブドットコム証券"
                Else
                    company = "楽天証券"
                End If

            End If

            Try
                ' MailNo numbers the mails within a trading day, starting at 1 with SaveBeforeNow
                ' as the day's start time.
                If MailNo = 0 Then
                    MailNo = 1
                    SaveBeforeNow = fncTickDateTime()
                Else
                    ' The yyyy/MM/dd strings compare in date order. More than a day after
                    ' SaveBeforeNow the count restarts at 1.
                    If Format(SaveBeforeNow.AddDays(2), "yyyy/MM/dd") > Format(fncTickDateTime(), "yyyy/MM/dd") Then
                        'Ｎｏ仮採番
                        If Format(SaveBeforeNow, "yyyy/MM/dd") = Format(fncTickDateTime(), "yyyy/MM/dd") Then
                            ' With SaveBeforeNow on day D and MailNo 5, a mail on day D gives 6,
                            ' one at 06:30 on D+1 also gives 6, and one at 08:00 on D+1 resets to
                            ' 1.
                            MailNo = MailNo + 1
                        ElseIf Format(SaveBeforeNow.AddDays(1), "yyyy/MM/dd") = Format(fncTickDateTime(), "yyyy/MM/dd") And Format(fncTickDateTime(), "HH:mm") <= "07:00" Then
                            MailNo = MailNo + 1
                        Else
                            MailNo = 1
                            SaveBeforeNow = fncTickDateTime()
                        End If
                    Else
                        MailNo = 1
                        SaveBeforeNow = fncTickDateTime()
                    End If
                End If

            mes.From = fromAddress
            mes.To.Add(toAddress)
                ' A cancel record carries the trade kind in field 3, so the order kind is its part
                ' after "：", field 4 is the detail, and the subject uses system number 000.
                If MailToken(3) = "取引種別：取消注文" Then
                    Call token(MailToken(3), "：", strToken, tokenCount)
                    ordersystem = " " & strToken(2)
                    werror = " " & MailToken(4)
                    header = ""
                    If pcname = "" Then
                        strSubject = MailToken(2) & addsystemname & ordersystem & "の" & "注文を受け付けました。（" & Format(fncTickDateTime(), "yyyy/MM/dd") & werror & header & " " & "マルチシステム番号：000" & " " & "MailNo:" & Format(MailNo, "000") & " " & pcname & " " & "[" & My.Computer.Name & "]）"
                    Else
                        strSubject = MailToken(2) & addsystemname & ordersystem & "の" & "注文を受け付けました。（" & Format(fncTickDateTime(), "yyyy/MM/dd") & werror & header & " " & "マルチシステム番号：000" & " " & "MailNo:" & Format(MailNo, "000") & " " & pcname & " " & "[" & My.Computer.Name & "]）"
                    End If
                Else
                    ' Otherwise field 4 holds the order kind after "：". A cancel kind takes its
                    ' detail from field 5; any other kind takes price and quantity from the parts
                    ' after "：" in fields 5 and 6.
                    Call token(MailToken(4), "：", strToken, tokenCount)
                    ordersystem = " " & strToken(2)
                    If strToken(2) = "取消注文" Then
                        werror = " " & MailToken(5)
                        header = ""
                    Else
                        Call token(MailToken(5), "：", strToken, tokenCount)
                        ' Field 5 "label：1500" becomes " 1500円", and field 6 becomes the quantity
                        ' with "枚".
                        werror = " " & strToken(2) & "円"
                        Call token(MailToken(6), "：", strToken, tokenCount)
                        header = " " & strToken(2) & "枚"
                    End If
                    If pcname = "" Then

                        strSubject = MailToken(2) & addsystemname & ordersystem & "の" & "注文を受け付けました。（" & Format(fncTickDateTime(), "yyyy/MM/dd") & werror & header & " " & MailToken(3) & " " & "MailNo:" & Format(MailNo, "000") & " " & pcname & " " & "[" & My.Computer.Name & "]）"
                    Else
                        ' With a matched system line the subject names the system, its number and
                        ' the broker instead of the raw field 3.
                        strSubject = MailToken(2) & addsystemname & ordersystem & "の" & "注文（" & Format(fncTickDateTime(), "yyyy/MM/dd") & werror & header & " " & Dealsystemname & " " & "MailNo:" & Format(MailNo, "000") & " " & company & " " & "[" & My.Computer.Name & "]）"
                    End If
                End If

                ' The subject is sent as a MIME encoded word: ISO-2022-JP bytes in Base64 inside
                ' "=?ISO-2022-JP?B?...?=".
                bytSrcData = System.Text.Encoding.GetEncoding("ISO-2022-JP").GetBytes(strSubject)
            '文字列をBase64エンコード
            strEncode = System.Convert.ToBase64String(bytSrcData)
                mes.Subject = "=?ISO-2022-JP?B?" & strEncode & "?="

                ' The system name, summary, broker and PC lines appear in the body only when a
                ' system line matched.
                If systemSummary = "" Then
                    mes.Body = "注文日時：" & Format(fncTickDateTime(), "yyyy/MM/dd") & " " & MailToken(1) & vbCrLf & "注文種別：" & MailToken(2) & vbCrLf & MailToken(3) & vbCrLf & _
                         MailToken(4) & vbCrLf & MailToken(5) & vbCrLf & MailToken(6) & vbCrLf & MailToken(7) & vbCrLf & _
                        MailToken(8) & vbCrLf & MailToken(9) & vbCrLf & MailToken(10) & vbCrLf & MailToken(11) & vbCrLf & MailToken(12) & vbCrLf & MailToken(13)
                Else
                    mes.Body = "注文日時：" & Format(fncTickDateTime(), "yyyy/MM/dd") & " " & MailToken(1) & vbCrLf & "注文種別：" & MailToken(2) & vbCrLf & systemSummary & vbCrLf & compname & vbCrLf & pcname & vbCrLf & xpcompname & vbCrLf & MailToken(3) & vbCrLf & _
                         MailToken(4) & vbCrLf & MailToken(5) & vbCrLf & MailToken(6) & vbCrLf & MailToken(7) & vbCrLf & _
                        MailToken(8) & vbCrLf & MailToken(9) & vbCrLf & MailToken(10) & vbCrLf & MailToken(11) & vbCrLf & MailToken(12) & vbCrLf & MailToken(13)

                End If

                smtp.Host = Mail_Server_TextBox.Text

                ' The string port converts implicitly under Option Strict Off; a non-numeric value
                ' throws here and is handled by the Catch below.
                smtp.Port = SmtpPort

                ' Port 25 sends without credentials; any other port uses the login and password
                ' boxes.
                If smtp.Port = 25 Then
                Else
                    smtp.Credentials = New System.Net.NetworkCredential(Mail_Login_TextBox.Text, Mail_Pass_TextBox.Text)
                End If

                ' SSL is turned on only when the second port field is exactly "1".
                If SmtpSecurePort = "1" Then
                    smtp.EnableSsl = True
                Else
                End If

                'メールの送信
                smtp.Timeout = 100000
                ' The SMTP timeout is 100 seconds, and the pooled connection is closed after 5
                ' seconds idle. Mono's SmtpClient has no ServicePoint (NotImplementedException).
                Try : smtp.ServicePoint.MaxIdleTime = 5000 : Catch ex As NotImplementedException : End Try

                smtp.Send(mes)
                ' werror held the subject's price or cancel detail; a sent mail is no error.
                werror = ""


            Catch ex As Exception
                ' The error text holds the time, the mail number, the body and the exception
                ' details.
                werror = "------------------  メール送信エラー  ------------------" & vbCrLf & _
                         "メール送信エラー日時：" & Format(Now, "yyyy/MM/dd HH:mm:ss") & vbCrLf & _
                         "メール送信エラーＮＯ．：" & Format(MailNo, "000") & vbCrLf & _
                         mes.Body & vbCrLf & _
                         "Excp:Message - " & ex.Message & vbCrLf & _
                         "Excp:HelpLink - " & ex.HelpLink & vbCrLf & _
                         "Excp:Source - " & ex.Source & vbCrLf & _
                         "Excp:StackTrace - " & ex.StackTrace & vbCrLf & _
                         "Excp:TargetSite - " & ex.TargetSite.ToString & vbCrLf
            Finally
                mes.Dispose()
                smtp.Dispose()
            End Try

        Else
        End If

        ' A failed send sets returncode to 4 and takes MailNo back by one, so the next mail reuses
        ' the number; the error text is written to a daily file only in administrator mode.
        If administratorpasscheck = True And werror <> "" Then
            FileHandle = FreeFile()
            FileName = apppath & "株てくおーとメール送信エラー情報_" & Format(Now, "yyyyMMdd") & ".txt"
            FileOpen(FileHandle, FileName, OpenMode.Append, OpenAccess.Write)
            PrintLine(FileHandle, werror)
            FileClose(FileHandle)
            returncode = 4
            MailNo = MailNo - 1
        ElseIf werror <> "" Then
            returncode = 4
            MailNo = MailNo - 1
        Else
        End If

    End Sub

    ''' <summary>
    ''' Sends a mail with the given title and body using the same server, port and address settings
    ''' as Contract_Mail_Send, without a mail number.
    ''' </summary>
    Private Sub Contract_Mail_Send2(ByRef title As String, ByRef data As String, ByRef returncode As Integer)
        Dim strToken(100) As String
        Dim tokenCount As Short

        Dim werror As String
        Dim header As String
        Dim SmtpPort As String
        Dim SmtpSecurePort As String

        Dim FileHandle As Integer
        Dim FileBuffer As String
        Dim rBuffer As String
        Dim wBuffer As String
        Dim FileName As String

        Dim smtp As SmtpClient
        Dim fromAddress As MailAddress
        Dim toAddress As MailAddress
        Dim mes As MailMessage

        werror = ""
        returncode = 0

        ' Skipped with returncode 0 when the title, body or any mail setting is empty, or when the
        ' port is "0".
        If Not String.IsNullOrEmpty(title) And Not String.IsNullOrEmpty(data) And Mail_Server_TextBox.Text <> "" And Mail_Port_TextBox.Text <> "" And _
        Mail_Port_TextBox.Text <> "0" And Mail_Send_TextBox.Text <> "" And _
        Mail_Receive_TextBox.Text <> "" Then
            smtp = New SmtpClient(Mail_Server_TextBox.Text)
            fromAddress = New MailAddress(Mail_Send_TextBox.Text, "株てくおーと", System.Text.Encoding.GetEncoding("iso-2022-jp"))
            toAddress = New MailAddress(Mail_Receive_TextBox.Text, Mail_Receive_TextBox.Text, System.Text.Encoding.GetEncoding("iso-2022-jp"))
            mes = New MailMessage()

            header = Mail_Port_TextBox.Text
            Call token(header, ",", strToken, tokenCount)
            Mail_Port_TextBox.Text = header
            If tokenCount = 2 Then
                SmtpPort = strToken(1)
                SmtpSecurePort = strToken(2)
            Else
                SmtpPort = strToken(1)
                SmtpSecurePort = "0"
            End If

            Try
                mes.From = fromAddress

                mes.To.Add(toAddress)
                ' Unlike Contract_Mail_Send, the subject is set as plain text with no encoded-word
                ' wrapping.
                mes.Subject = title
                mes.Body = data

                smtp.Host = Mail_Server_TextBox.Text
                smtp.Port = SmtpPort
                If smtp.Port = 25 Then
                Else
                    smtp.Credentials = New System.Net.NetworkCredential(Mail_Login_TextBox.Text, Mail_Pass_TextBox.Text)
                End If

                If SmtpSecurePort = "1" Then
                    smtp.EnableSsl = True
                Else
                End If

                'メールの送信
                smtp.Timeout = 100000
                Try : smtp.ServicePoint.MaxIdleTime = 5000 : Catch ex As NotImplementedException : End Try

                smtp.Send(mes)


            Catch ex As Exception
                werror = "------------------  メール送信エラー  ------------------" & vbCrLf & _
                         "メール送信エラー日時：" & Format(Now, "yyyy/MM/dd HH:mm:ss") & vbCrLf & _
                         mes.Body & vbCrLf & _
                         "Excp:Message - " & ex.Message & vbCrLf & _
                         "Excp:HelpLink - " & ex.HelpLink & vbCrLf & _
                         "Excp:Source - " & ex.Source & vbCrLf & _
                         "Excp:StackTrace - " & ex.StackTrace & vbCrLf & _
                         "Excp:TargetSite - " & ex.TargetSite.ToString & vbCrLf
            Finally
                mes.Dispose()
                smtp.Dispose()
            End Try

        Else
        End If

        ' Here returncode becomes 4 only when administrator mode is on and an error text exists,
        ' and MailNo is not touched.
        If administratorpasscheck = True And werror <> "" Then
            FileHandle = FreeFile()
            FileName = apppath & "株てくおーとメール送信エラー情報_" & Format(Now, "yyyyMMdd") & ".txt"
            FileOpen(FileHandle, FileName, OpenMode.Append, OpenAccess.Write)
            PrintLine(FileHandle, werror)
            FileClose(FileHandle)
            returncode = 4
        Else
        End If

    End Sub

    ''' <summary>
    ''' Handles the completion of an asynchronous send by writing cancelled, error or completed to
    ''' the console.
    ''' </summary>
    Private Sub smtpClient_SendCompleted(ByVal sender As Object, _
                ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        ' Expects the MailMessage passed as the user state token when the send was started.
        Dim mes As MailMessage = CType(e.UserState, MailMessage)

        If e.Cancelled Then
            Console.WriteLine("[{0}]の送信はキャンセルされました。", mes.Subject)
        ElseIf Not (e.Error Is Nothing) Then
            Console.WriteLine("[{0}]の送信でエラーが発生しました。", mes.Subject)
            Console.WriteLine(e.Error.Message)
        Else
            Console.WriteLine("[{0}]の送信が完了しました。", mes.Subject)
        End If

        ' The message is disposed in every outcome, so the caller must not use it after the send
        ' completes.
        mes.Dispose()
    End Sub


End Class
