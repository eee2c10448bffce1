Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports System.Net.Mail

Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads a comma-separated file and writes a summary file. Each input line is split on commas;
    ''' column Dayindex must parse as a date and column Index as a number, which is the trade's
    ''' profit or loss. Rows are grouped by calendar month and year as they arrive, so the input
    ''' must already be in date order. Otherwise the same month is written more than once.
    ''' </summary>
    Private Sub SubProfitEvaluation(ByVal Infilename As String, ByVal Outfilename As String, ByVal Dayindex As Short, ByVal Index As Short)

        ' Holds the fields of the current line. Dayindex and Index must be valid positions in this
        ' array.
        Dim StrList(20) As String
        Dim token_Counter As Short
        Dim WORDS As String

        ' Sentinel meaning "no valid row yet". Both boundary tests check for it, so no summary row
        ' is written before the first valid row, when there is no previous month to close.
        Dim Applieddate As Date = "1960/03/30"

        ' Monthly totals. Profits add positive values and losses add negative ones, so a loss
        ' total is zero or below. Draws are counted but add nothing to either total.
        Dim 勝ちトレード数_月 As Integer = 0
        Dim 利益_月 As Decimal = 0
        Dim 負けトレード数_月 As Integer = 0
        Dim 損失_月 As Decimal = 0
        Dim 分けトレード数_月 As Integer = 0

        ' Yearly totals, kept and reset like the monthly ones but only at a change of year.
        Dim 勝ちトレード数_年 As Integer = 0
        Dim 利益_年 As Decimal = 0
        Dim 負けトレード数_年 As Integer = 0
        Dim 損失_年 As Decimal = 0
        Dim 分けトレード数_年 As Integer = 0

        ' Whole-period totals. They are never reset and are written once, as the last row.
        Dim 勝ちトレード数_全 As Integer = 0
        Dim 利益_全 As Decimal = 0
        Dim 負けトレード数_全 As Integer = 0
        Dim 損失_全 As Decimal = 0
        Dim 分けトレード数_全 As Integer = 0

        Dim InFile As Integer
        Dim DealFile As Integer

        ' FreeFile is called again before each FileOpen, so the two files get different file
        ' numbers.
        InFile = FreeFile()
        FileOpen(InFile, Infilename, OpenMode.Input, OpenAccess.Read)

        DealFile = FreeFile()
        ' Output mode replaces any existing file with the same name.
        FileOpen(DealFile, Outfilename, OpenMode.Output, OpenAccess.Write)

        Dim Intitle As String
        Dim buff As String
        ' The header lists thirteen columns, and every row built below writes the same thirteen
        ' values in the same order.
        Intitle = "日付,勝ちトレード数,負けトレード数,分けトレード数,売買回数,勝率,利益,損失,損益,プロフィットファクター,勝ちトレードの平均利益,負けトレードの平均損失,ペイオフレシオ"
        PrintLine(DealFile, Intitle)

        Dim 勝率 As Decimal
        Dim PF As Decimal
        Dim 勝ちトレードの平均利益 As Decimal
        Dim 負けトレードの平均損失 As Decimal
        Dim ペイオフレシオ As Decimal

        Do While Not EOF(InFile)

            buff = LineInput(InFile)

            WORDS = ","

            token(buff, WORDS, StrList, token_Counter)

            ' Lines whose date or value column fails these tests, such as a header line in the
            ' input, are skipped entirely. They also leave Applieddate unchanged.
            If (IsDate(StrList(Dayindex)) And IsNumeric(StrList(Index))) Then

                ' A value above zero is a win, zero is a draw, and below zero is a loss.
                ' Whole-period totals are updated before any boundary check because they never
                ' need flushing.
                If CDbl(StrList(Index)) > 0 Then
                    勝ちトレード数_全 = 勝ちトレード数_全 + 1
                    利益_全 = 利益_全 + CDec(StrList(Index))

                ElseIf CDbl(StrList(Index)) = 0 Then
                    分けトレード数_全 = 分けトレード数_全 + 1

                Else
                    負けトレード数_全 = 負けトレード数_全 + 1
                    損失_全 = 損失_全 + CDec(StrList(Index))
                End If

                ' A change of month or year from the previous valid row closes the previous month
                ' before the current row is added. For example, after 2020/01/31 +500, a row dated
                ' 2020/02/03 -200 first writes the January row with one win and profit 500, then
                ' starts February with one loss.
                If (Month(Applieddate) <> Month(CDate(StrList(Dayindex))) Or Year(Applieddate) <> Year(CDate(StrList(Dayindex)))) And Applieddate <> "1960/03/30" Then
                    ' Win rate is wins over all trades times 100, passed to fncFourdownFiveup with
                    ' 3. For example, 3 wins out of 4 trades gives 75.
                    If 勝ちトレード数_月 + 負けトレード数_月 + 分けトレード数_月 = 0 Then
                        勝率 = 0
                    Else
                        勝率 = fncFourdownFiveup(CDec(勝ちトレード数_月 / (勝ちトレード数_月 + 負けトレード数_月 + 分けトレード数_月) * 100), 3)
                    End If

                    ' A month with no losses gets a profit factor of 0 instead of dividing by
                    ' zero.
                    If 損失_月 = 0 Then
                        PF = 0
                    Else
                        ' Losses are negative, so the sign is flipped. For example, profit 900 and
                        ' loss -300 give 900 / -300 * -1 = 3.
                        PF = fncFourdownFiveup(利益_月 / 損失_月 * -1, 3)
                    End If

                    If 勝ちトレード数_月 = 0 Then
                        勝ちトレードの平均利益 = 0
                    Else
                        勝ちトレードの平均利益 = fncFourdownFiveup(利益_月 / 勝ちトレード数_月, 3)
                    End If

                    ' The average loss stays negative, for example -300 over 2 losses gives -150.
                    If 負けトレード数_月 = 0 Then
                        負けトレードの平均損失 = 0
                    Else
                        負けトレードの平均損失 = fncFourdownFiveup(損失_月 / 負けトレード数_月, 3)
                    End If
                    ' The payoff ratio is built from the already-rounded averages, with the sign
                    ' flipped as for the profit factor. For example, 300 / -150 * -1 = 2.
                    If 負けトレードの平均損失 = 0 Then
                        ペイオフレシオ = 0
                    Else
                        ペイオフレシオ = fncFourdownFiveup(勝ちトレードの平均利益 / 負けトレードの平均損失 * -1, 3)
                    End If

                    ' The row is labelled with Applieddate, which is still the previous row's
                    ' date, so it names the month being closed. Net profit is profit plus the
                    ' negative loss.
                    Intitle = Format(Applieddate, "yyyy年MM月") + "," + CStr(勝ちトレード数_月) + "," + CStr(負けトレード数_月) + "," + CStr(分けトレード数_月) + "," + CStr(勝ちトレード数_月 + 負けトレード数_月 + 分けトレード数_月) + "," + CStr(勝率) + "," + CStr(利益_月) + "," + CStr(損失_月) + "," + CStr(利益_月 + 損失_月) + "," + CStr(PF) + "," + CStr(勝ちトレードの平均利益) + "," + CStr(負けトレードの平均損失) + "," + CStr(ペイオフレシオ)
                    PrintLine(DealFile, Intitle)

                    勝ちトレード数_月 = 0
                    利益_月 = 0
                    負けトレード数_月 = 0
                    損失_月 = 0
                    分けトレード数_月 = 0
                Else

                End If

                ' The current row is added only after the flush, so it counts toward its own month
                ' and not the one just closed.
                If CDbl(StrList(Index)) > 0 Then
                    勝ちトレード数_月 = 勝ちトレード数_月 + 1
                    利益_月 = 利益_月 + CDec(StrList(Index))
                ElseIf CDbl(StrList(Index)) = 0 Then
                    分けトレード数_月 = 分けトレード数_月 + 1
                Else
                    負けトレード数_月 = 負けトレード数_月 + 1
                    損失_月 = 損失_月 + CDec(StrList(Index))
                End If

                ' This runs after the month check on the same row. At a year change, the December
                ' month row is therefore written before that year's total row.
                If Year(Applieddate) <> Year(CDate(StrList(Dayindex))) And Applieddate <> "1960/03/30" Then
                    If 勝ちトレード数_年 + 負けトレード数_年 + 分けトレード数_年 = 0 Then
                        勝率 = 0
                    Else
                        勝率 = fncFourdownFiveup(CDec(勝ちトレード数_年 / (勝ちトレード数_年 + 負けトレード数_年 + 分けトレード数_年) * 100), 3)
                    End If

                    If 損失_年 = 0 Then
                        PF = 0
                    Else
                        PF = fncFourdownFiveup(利益_年 / 損失_年 * -1, 3)
                    End If

                    If 勝ちトレード数_年 = 0 Then
                        勝ちトレードの平均利益 = 0
                    Else
                        勝ちトレードの平均利益 = fncFourdownFiveup(利益_年 / 勝ちトレード数_年, 3)
                    End If

                    If 負けトレード数_年 = 0 Then
                        負けトレードの平均損失 = 0
                    Else
                        負けトレードの平均損失 = fncFourdownFiveup(損失_年 / 負けトレード数_年, 3)
                    End If
                    If 負けトレードの平均損失 = 0 Then
                        ペイオフレシオ = 0
                    Else
                        ペイオフレシオ = fncFourdownFiveup(勝ちトレードの平均利益 / 負けトレードの平均損失 * -1, 3)
                    End If

                    Intitle = Format(Applieddate, "yyyy年") + "," + CStr(勝ちトレード数_年) + "," + CStr(負けトレード数_年) + "," + CStr(分けトレード数_年) + "," + CStr(勝ちトレード数_年 + 負けトレード数_年 + 分けトレード数_年) + "," + CStr(勝率) + "," + CStr(利益_年) + "," + CStr(損失_年) + "," + CStr(利益_年 + 損失_年) + "," + CStr(PF) + "," + CStr(勝ちトレードの平均利益) + "," + CStr(負けトレードの平均損失) + "," + CStr(ペイオフレシオ)
                    PrintLine(DealFile, Intitle)

                    勝ちトレード数_年 = 0
                    利益_年 = 0
                    負けトレード数_年 = 0
                    損失_年 = 0
                    分けトレード数_年 = 0
                Else

                End If

                ' As with months, the current row joins the new year only after the old year is
                ' written.
                If CDbl(StrList(Index)) > 0 Then
                    勝ちトレード数_年 = 勝ちトレード数_年 + 1
                    利益_年 = 利益_年 + CDec(StrList(Index))
                ElseIf CDbl(StrList(Index)) = 0 Then
                    分けトレード数_年 = 分けトレード数_年 + 1
                Else
                    負けトレード数_年 = 負けトレード数_年 + 1
                    損失_年 = 損失_年 + CDec(StrList(Index))
                End If

                ' The string is converted to a Date because Option Strict is off. Only valid rows
                ' reach this point, so invalid lines never move the boundary.
                Applieddate = StrList(Dayindex)
            Else

            End If

        Loop

        ' After the loop, the open month and year are always flushed. With no valid rows at all,
        ' these two rows carry the sentinel date and zero counts.
        If 勝ちトレード数_月 + 負けトレード数_月 + 分けトレード数_月 = 0 Then
            勝率 = 0
        Else
            勝率 = fncFourdownFiveup(CDec(勝ちトレード数_月 / (勝ちトレード数_月 + 負けトレード数_月 + 分けトレード数_月) * 100), 3)
        End If

        If 損失_月 = 0 Then
            PF = 0
        Else
            PF = fncFourdownFiveup(利益_月 / 損失_月 * -1, 3)
        End If

        If 勝ちトレード数_月 = 0 Then
            勝ちトレードの平均利益 = 0
        Else
            勝ちトレードの平均利益 = fncFourdownFiveup(利益_月 / 勝ちトレード数_月, 3)
        End If

        If 負けトレード数_月 = 0 Then
            負けトレードの平均損失 = 0
        Else
            負けトレードの平均損失 = fncFourdownFiveup(損失_月 / 負けトレード数_月, 3)
        End If
        If 負けトレードの平均損失 = 0 Then
            ペイオフレシオ = 0
        Else
            ペイオフレシオ = fncFourdownFiveup(勝ちトレードの平均利益 / 負けトレードの平均損失 * -1, 3)
        End If

        Intitle = Format(Applieddate, "yyyy年MM月") + "," + CStr(勝ちトレード数_月) + "," + CStr(負けトレード数_月) + "," + CStr(分けトレード数_月) + "," + CStr(勝ちトレード数_月 + 負けトレード数_月 + 分けトレード数_月) + "," + CStr(勝率) + "," + CStr(利益_月) + "," + CStr(損失_月) + "," + CStr(利益_月 + 損失_月) + "," + CStr(PF) + "," + CStr(勝ちトレードの平均利益) + "," + CStr(負けトレードの平均損失) + "," + CStr(ペイオフレシオ)
        PrintLine(DealFile, Intitle)

        If 勝ちトレード数_年 + 負けトレード数_年 + 分けトレード数_年 = 0 Then
            勝率 = 0
        Else
            勝率 = fncFourdownFiveup(CDec(勝ちトレード数_年 / (勝ちトレード数_年 + 負けトレード数_年 + 分けトレード数_年) * 100), 3)
        End If

        If 損失_年 = 0 Then
            PF = 0
        Else
            PF = fncFourdownFiveup(利益_年 / 損失_年 * -1, 3)
        End If

        If 勝ちトレード数_年 = 0 Then
            勝ちトレードの平均利益 = 0
        Else
            勝ちトレードの平均利益 = fncFourdownFiveup(利益_年 / 勝ちトレード数_年, 3)
        End If

        If 負けトレード数_年 = 0 Then
            負けトレードの平均損失 = 0
        Else
            負けトレードの平均損失 = fncFourdownFiveup(損失_年 / 負けトレード数_年, 3)
        End If
        If 負けトレードの平均損失 = 0 Then
            ペイオフレシオ = 0
        Else
            ペイオフレシオ = fncFourdownFiveup(勝ちトレードの平均利益 / 負けトレードの平均損失 * -1, 3)
        End If

        Intitle = Format(Applieddate, "yyyy年") + "," + CStr(勝ちトレード数_年) + "," + CStr(負けトレード数_年) + "," + CStr(分けトレード数_年) + "," + CStr(勝ちトレード数_年 + 負けトレード数_年 + 分けトレード数_年) + "," + CStr(勝率) + "," + CStr(利益_年) + "," + CStr(損失_年) + "," + CStr(利益_年 + 損失_年) + "," + CStr(PF) + "," + CStr(勝ちトレードの平均利益) + "," + CStr(負けトレードの平均損失) + "," + CStr(ペイオフレシオ)
        PrintLine(DealFile, Intitle)

        ' The whole-period statistics use the same formulas and zero guards as the monthly and
        ' yearly ones.
        If 勝ちトレード数_全 + 負けトレード数_全 + 分けトレード数_全 = 0 Then
            勝率 = 0
        Else
            勝率 = fncFourdownFiveup(CDec(勝ちトレード数_全 / (勝ちトレード数_全 + 負けトレード数_全 + 分けトレード数_全) * 100), 3)
        End If

        If 損失_全 = 0 Then
            PF = 0
        Else
            PF = fncFourdownFiveup(利益_全 / 損失_全 * -1, 3)
        End If

        If 勝ちトレード数_全 = 0 Then
            勝ちトレードの平均利益 = 0
        Else
            勝ちトレードの平均利益 = fncFourdownFiveup(利益_全 / 勝ちトレード数_全, 3)
        End If

        If 負けトレード数_全 = 0 Then
            負けトレードの平均損失 = 0
        Else
            負けトレードの平均損失 = fncFourdownFiveup(損失_全 / 負けトレード数_全, 3)
        End If
        If 負けトレードの平均損失 = 0 Then
            ペイオフレシオ = 0
        Else
            ペイオフレシオ = fncFourdownFiveup(勝ちトレードの平均利益 / 負けトレードの平均損失 * -1, 3)
        End If

        ' The final row uses a fixed label instead of a date.
        Intitle = "全期間" + "," + CStr(勝ちトレード数_全) + "," + CStr(負けトレード数_全) + "," + CStr(分けトレード数_全) + "," + CStr(勝ちトレード数_全 + 負けトレード数_全 + 分けトレード数_全) + "," + CStr(勝率) + "," + CStr(利益_全) + "," + CStr(損失_全) + "," + CStr(利益_全 + 損失_全) + "," + CStr(PF) + "," + CStr(勝ちトレードの平均利益) + "," + CStr(負けトレードの平均損失) + "," + CStr(ペイオフレシオ)
        PrintLine(DealFile, Intitle)

        ' The input is closed first, then the output file.
        FileClose(InFile)
        FileClose(DealFile)

    End Sub

	''' <summary>
	''' Writes one group of settings with SaveSetting under the application name DRAVATIX, mostly in
	''' section Addin. Index selects the group, and a value matching no Case writes nothing. Each
	''' value is read from a form field or control when the call is made.
	''' </summary>
	Private Sub subPutDravatixRege(ByRef Index As Short)
		Select Case Index
			Case 0
				' Group 0 always writes these three start-up values.
				SaveSetting("DRAVATIX", "Addin", "CalvaFenStartDate", calvafenstartdate)
				SaveSetting("DRAVATIX", "Addin", "CalvaFenStartVersion", CStr(calvafenstartversion))
				SaveSetting("DRAVATIX", "Addin", "CalvaFenAgent", CStr(calvafenagent))
                ' In trial mode, the four keys below are not written.
                If TrialCompileMode = True Then
                Else
                    SaveSetting("DRAVATIX", "Addin", "EcCipherAutoDate", CStr(eccipherautodate))
                    SaveSetting("DRAVATIX", "Addin", "EcCipherAutoVersion", CStr(eccipherautoversion))
                    SaveSetting("DRAVATIX", "Addin", "CalvaFenDay", CStr(calvafenday))
                    SaveSetting("DRAVATIX", "Addin", "CalvaFenContinuationPassWord", CStr(calvafencontinuationpassword))
                End If
            Case 1
                ' The four login rows are stored by control index 0 to 3, each as the text the
                ' field holds at the time of the call.
                SaveSetting("DRAVATIX", "Addin", "CalvaFenCompanyId", CStr(calvafencompanyid))
                SaveSetting("DRAVATIX", "Addin", "RakutenLoginId", CStr(LoginId_Text(0).Text))
                SaveSetting("DRAVATIX", "Addin", "RakutenLoginPassWord", CStr(LoginPassWord_Text(0).Text))
                SaveSetting("DRAVATIX", "Addin", "RakutenDealPassWord", CStr(DealPassWord_Text(0).Text))

                SaveSetting("DRAVATIX", "Addin", "MatsuiLoginId", CStr(LoginId_Text(1).Text))
                SaveSetting("DRAVATIX", "Addin", "MatsuiLoginPassWord", CStr(LoginPassWord_Text(1).Text))
                SaveSetting("DRAVATIX", "Addin", "MatsuiDealPassWord", CStr(DealPassWord_Text(1).Text))

                SaveSetting("DRAVATIX", "Addin", "JoinvestLoginId", CStr(LoginId_Text(2).Text))
                SaveSetting("DRAVATIX", "Addin", "JoinvestLoginPassWord", CStr(LoginPassWord_Text(2).Text))
                SaveSetting("DRAVATIX", "Addin", "JoinvestDealPassWord", CStr(DealPassWord_Text(2).Text))

                SaveSetting("DRAVATIX", "Addin", "KabudotcomLoginId", CStr(LoginId_Text(3).Text))
                SaveSetting("DRAVATIX", "Addin", "KabudotcomLoginPassWord", CStr(LoginPassWord_Text(3).Text))
                SaveSetting("DRAVATIX", "Addin", "KabudotcomDealPassWord", CStr(DealPassWord_Text(3).Text))
                ' Writes BrokerUrl entries 1 to 4 under keys ending in the loop number, such as
                ' CalvaFenBrokerUrl1.
                For i As Integer = 1 To 4
                    SaveSetting("DRAVATIX", "Addin", "CalvaFenBrokerUrl" & i, BrokerUrl(i))
                Next

            Case 2
                SaveSetting("DRAVATIX", "Addin", "CalvaFenAppPath", apppath)
            Case 3
                SaveSetting("DRAVATIX", "Addin", "DravatixAnalysisAndCalvaFenDate", ktecanalysisandcalvafendate)
                ' This is the only key written to the Common section; all others go to Addin.
                SaveSetting("DRAVATIX", "Common", "EcCipherDravatixAnalysisAutoDate", eccipherktecanalysisautodate)
            Case 4
                SaveSetting("DRAVATIX", "Addin", "DravatixSystemDir", ktecsystemdir)
            Case 5
                SaveSetting("DRAVATIX", "Addin", "CalvaFenMailServer", CStr(Mail_Server_TextBox.Text))
                SaveSetting("DRAVATIX", "Addin", "CalvaFenMailPort", CStr(Mail_Port_TextBox.Text))

                SaveSetting("DRAVATIX", "Addin", "CalvaFenMailSend", CStr(Mail_Send_TextBox.Text))
                SaveSetting("DRAVATIX", "Addin", "CalvaFenMailReceive", CStr(Mail_Receive_TextBox.Text))

                SaveSetting("DRAVATIX", "Addin", "CalvaFenMailLogin", CStr(Mail_Login_TextBox.Text))
                ' The password is kept encrypted for this Windows user (DPAPI), as Base64.
                SaveSetting("DRAVATIX", "Addin", "CalvaFenMailPass", Convert.ToBase64String(System.Security.Cryptography.ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(Mail_Pass_TextBox.Text), Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser)))
            Case 6
                ' Stores the selected position in hostBox, not the host text. Reading it back must
                ' map it to the same list order.
                SaveSetting("DRAVATIX", "Addin", "CalvaFenNTPhostid", CStr(hostBox.SelectedIndex))
                SaveSetting("DRAVATIX", "Addin", "CalvaFenNTPInterval", CStr(NTPInterval))
            Case 7
                SaveSetting("DRAVATIX", "Addin", "CalvaFenfxddeserverid", CStr(fxddeserverid))
                SaveSetting("DRAVATIX", "Addin", "CalvaFenfxsimbleusd", CStr(fxsimbleusd))
                SaveSetting("DRAVATIX", "Addin", "CalvaFenfxsimbleeur", CStr(fxsimbleeur))
                SaveSetting("DRAVATIX", "Addin", "CalvaFenfxsimbledj30m", CStr(fxsimbledj30m))
            ' Group 50 is the only one that stores MonthlyContractMonth.
            Case 50
                SaveSetting("DRAVATIX", "Addin", "MonthlyContractMonth", CStr(MonthlyContractMonth))
        End Select

    End Sub
    ''' <summary>
    ''' On close, saves setting groups 0, 1, 5, 6 and 7, then closes the mailslot. Groups 2, 3, 4
    ''' and 50 are not saved here. Group 1 is written after the Encipher calls on the twelve login
    ''' fields. Any change those calls make to the field text is therefore what gets stored.
    ''' </summary>
    Private Sub deal_Form_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancel is copied here and written back unchanged at the end, so this handler never stops
        ' the form from closing.
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

        ' Group 0 is saved before the login fields go through Encipher, and does not read those
        ' fields.
        Call subPutDravatixRege(0)

        Encipher(LoginId_Text(0).Text, "calvafen")
        Encipher(LoginPassWord_Text(0).Text, "calvafen")
        Encipher(DealPassWord_Text(0).Text, "calvafen")

        Encipher(LoginId_Text(1).Text, "calvafen")
        Encipher(LoginPassWord_Text(1).Text, "calvafen")
        Encipher(DealPassWord_Text(1).Text, "calvafen")

        Encipher(LoginId_Text(2).Text, "calvafen")
        Encipher(LoginPassWord_Text(2).Text, "calvafen")
        Encipher(DealPassWord_Text(2).Text, "calvafen")

        Encipher(LoginId_Text(3).Text, "calvafen")
        Encipher(LoginPassWord_Text(3).Text, "calvafen")
        Encipher(DealPassWord_Text(3).Text, "calvafen")

        Call subPutDravatixRege(1)
        Call subPutDravatixRege(5)
        Call subPutDravatixRege(6)
        Call subPutDravatixRege(7)

        ' The mailslot is closed only after every setting has been written.
        MailslotAutoDealSlotClose()

        eventArgs.Cancel = Cancel
    End Sub
    ''' <summary>
    ''' Counts clicks on the label. Only the click that brings the counter to exactly 3 fetches a
    ''' ranking page through GetoHttp and passes ObjWebResponse to nikkeidateget. Nothing in this
    ''' handler resets the counter, so later clicks do nothing here.
    ''' </summary>
    Private Sub Limit_Label_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Limit_Label.Click

        Limit_Label_Click_Count = Limit_Label_Click_Count + 1

        If Limit_Label_Click_Count = 3 Then

            strURI = "https://www.nikkei.com/markets/ranking/page/?bd=vol"
            GetoHttp(strURI, "Get_日付取得（日経新聞）")
            Call nikkeidateget(ObjWebResponse)
        Else
        End If

    End Sub

End Class
