' Works out the licence state and fills the new-order panel of deal_Form from quote responses.
' subPassCheck compares deciphered stored dates with the start date and with today (or nowdate),
' then picks the caption for License_Frame and Limit_Label. Each new_order_form_Change* routine
' follows the same order: it saves the response in NewOrderFormResponseText, calls
' new_order_deal_enabletrue, sets the market options, and gets price fields from a subGetKabuka
' variant into kakaku_Text(0..5). It then colours the change field by its sign and writes the
' board and labels. Some variants share the module fields parm, parmcount and outvalue through
' fncGetSendParm, so those fields must be set right before each call.
Option Strict On
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form

    '定期処理
    Private Sub subPassCheck(ByRef id As Short)
        '要素数10001=インデックス0開始なので、10000要素
        Dim okkuren(10000) As String
        ' Only the dates and string buffers declared below take part in the checks that follow.
        Dim kaiInput(1000) As String
        Dim uriInput(1000) As String
        Dim jokenInput(1000) As String
        Dim string1 As String
        Dim string2 As String
        Dim buffer As String
        Dim stri2 As String
        Dim string3 As String
        Dim string2t As String

        'ライセンスチェック
        string1 = "ZGcJ/PL/x1"
        ' Decipher is given the variable and the key, and the result is read back from that same
        ' variable afterwards, so the literal is copied into stri2 before deciphering.
        stri2 = string1
        buffer = "calvafen"
        Decipher(stri2, buffer)
        string2 = stri2
        ' The same literal is deciphered a second time into string3. That copy is only used in
        ' TrialCompileMode, where CDate gets it without an IsDate test and throws if it is not a
        ' date.
        string2t = "ZGcJ/PL/x1"
        buffer = "calvafen"
        Decipher(string2t, buffer)
        string3 = string2t
        If TrialCompileMode = True Then
            trialpassdate = CDate(string3)
        ElseIf IsDate(string2) Then
            ' A literal that doesn't decode to a date leaves no trial date, so the trial fails.
            trialpassdate = CDate(string2)
        End If

        ' Outside TrialCompileMode the trial end is capped at 15 days after calvafenstartdate.
        ' ToOADate counts in days, so adding 15 adds 15 days: a decoded date 30 days after the
        ' start becomes start plus 15. CDate throws if calvafenstartdate is empty or can't be
        ' parsed, so it has to hold a parseable date before this line runs.
        If trialpassdate > System.DateTime.FromOADate(CDate(calvafenstartdate).ToOADate + 15) Then
            ' The empty Then branch means TrialCompileMode keeps the decoded date uncapped.
            If (TrialCompileMode) Then
            Else
                ' The capped value is recomputed from calvafenstartdate the same way as in the
                ' condition above.
                trialpassdate = System.DateTime.FromOADate(CDate(calvafenstartdate).ToOADate + 15)
            End If
        Else
        End If
        ' The flag is cleared on every call before either path runs, so a True from an earlier
        ' call never carries over.
        trialpasscheck = False

        ' An id of 0 measures everything against the local VB.Today. Any other id also uses
        ' nowdate and goes on to work out analysisandtrialpasscheck.
        If id = 0 Then
            ' The trial can only pass if its end date is today or later. Otherwise trialpasscheck
            ' stays False and the two stricter tests are skipped.
            If trialpassdate >= VB.Today Then
                trialpasscheck = True
                ' eccipherautodate is kept enciphered under the key "calvafencipher" and is
                ' deciphered into a working buffer, so the stored field itself is left unchanged.
                buffer = eccipherautodate
                Decipher(buffer, "calvafencipher")
                ' The trial fails unless the deciphered eccipherautodate equals calvafenstartdate
                ' and neither value is empty. VB's Or evaluates every operand, so all three
                ' comparisons always run.
                If buffer <> calvafenstartdate Or buffer = "" Or calvafenstartdate = "" Then
                    If (TrialCompileMode) Then
                    Else
                        trialpasscheck = False
                    End If
                Else
                End If
                ' A trial end 20 or more days ahead fails outside TrialCompileMode. If today is
                ' day D, an end date of D+19 passes and D+20 fails. Together with the 15-day cap,
                ' a valid date must lie between today and start+15.
                If trialpassdate >= System.DateTime.FromOADate(VB.Today.ToOADate + 20) Then
                    If (TrialCompileMode) Then
                    Else
                        trialpasscheck = False
                    End If
                Else
                End If
            Else
            End If
            ' These run after the trial result is set and whether or not it passed. They feed
            ' calvafencontinue and calvafenpasscheck, which the label block below reads.
            calvafencontinuecheck()

            ' calvafendaycheck gets today's date on this path, where the other path passes
            ' nowdate.
            calvafendaycheck((VB.Today))
        Else
            ' All three terms must hold: the trial end is not before nowdate, it is not before
            ' today, and nowdate differs from the fixed date literal. And evaluates all three.
            If trialpassdate >= nowdate And trialpassdate >= VB.Today And CDate("1960/03/30") <> nowdate Then
                trialpasscheck = True
                buffer = eccipherautodate
                Decipher(buffer, "calvafencipher")
                If buffer <> calvafenstartdate Or buffer = "" Or calvafenstartdate = "" Then
                    If (TrialCompileMode) Then
                    Else
                        trialpasscheck = False
                    End If
                Else
                End If
                ' This is the same 20-day rule as the id = 0 path, but counted from nowdate
                ' instead of today.
                If trialpassdate >= System.DateTime.FromOADate(nowdate.ToOADate + 20) Then
                    If (TrialCompileMode) Then
                    Else
                        trialpasscheck = False
                    End If
                Else
                End If
            Else
            End If
            ' Cleared first, so any path that sets nothing below leaves it False.
            analysisandtrialpasscheck = False
            ' Both the analysis flag (set outside this routine) and this call's trial result must
            ' be True before the stored field is read or written.
            If analysispasscheck = True And trialpasscheck = True Then
                ' Called before the comparison that reads eccipherktecanalysisautodate.
                subGetDravatixRege(CShort(3))
                ' If the stored field equals the plain value, it is enciphered, written back
                ' through subPutDravatixRege(3) and accepted. Later calls then take the decipher
                ' comparison in the Else branch.
                If eccipherktecanalysisautodate = ktecanalysisandcalvafendate Then
                    buffer = ktecanalysisandcalvafendate
                    Encipher(buffer, "calvafencipher")
                    eccipherktecanalysisautodate = buffer
                    subPutDravatixRege((3))
                    analysisandtrialpasscheck = True
                Else
                    ' Any stored value that differs from the plain text is treated as ciphertext.
                    ' Only an exact match after deciphering sets the flag, and anything else
                    ' leaves it False.
                    buffer = eccipherktecanalysisautodate
                    Decipher(buffer, "calvafencipher")
                    If buffer = ktecanalysisandcalvafendate Then
                        analysisandtrialpasscheck = True
                    Else
                    End If
                End If
            Else
            End If
            ' This is the same pair of checks as on the id = 0 path, fed with nowdate instead of
            ' today.
            calvafencontinuecheck()
            calvafendaycheck(nowdate)
        End If

        ' The first true flag wins, in this order: administrator, calvafenpasscheck,
        ' calvafencontinue, trial, and finally expired. analysisandtrialpasscheck plays no part in
        ' the caption.
        If administratorpasscheck = True Then
            License_Frame.Text = "ライセンス情報 (管理者：山田太郎)"
            Limit_Label.Text = "利用期限：　期限はありません。"
        ElseIf calvafenpasscheck = True Then
            License_Frame.Text = "ライセンス情報 (自動売買可能ユーザ)"
            ' Format with "yyyy/MM/dd" shows the end date as four-digit year, month and day.
            Limit_Label.Text = "利用期限：　" & Format(calvafenpassdate, "yyyy/MM/dd") & "　までです。"
        ElseIf calvafencontinue = True Then
            License_Frame.Text = "ライセンス情報 (自動売買不可ユーザ)"
            Limit_Label.Text = "利用期限：　期限はありません。"
        ElseIf trialpasscheck = True Then
            License_Frame.Text = "ライセンス情報 (試用ユーザ)"
            Limit_Label.Text = "試用期限：　" & Format(trialpassdate, "yyyy/MM/dd") & "　までです。"
        Else
            License_Frame.Text = "ライセンス情報 (試用期限切れユーザ)"
            ' If neither assignment to trialpassdate ran in this call, it shows whatever value the
            ' field already held.
            Limit_Label.Text = "試用期限：　" & Format(trialpassdate, "yyyy/MM/dd") & "　まででした。"
        End If

        'UPGRADE_WARNING: DoEvents はより多くのコンテキストをサポートするために新しい動作を持つことができます。クリック for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE1-A9CE-476F-A8D3-18C76C4A0A80"'
        System.Windows.Forms.Application.DoEvents()

    End Sub

    '新規発注画面表示ボタン
    Private Sub new_order_form_Change(ByRef inputdata As String)
        ' Fills the panel on first display for a stock. Markets come back as numeric codes 1, 2, 5
        ' and 9, and the whole price board comes from subGetKehaine.
        Dim marketCd As String
        Dim responseMarketCd As Short
        Dim store(100) As String
        Dim i As Integer
        Dim imax As Integer
        Dim storeCount As Short

        '新規発注画面を表示前に、入庫してる株価を保存
        NewOrderFormResponseText = inputdata

        ' Everything is enabled first so the lines below only need to disable or re-enable
        ' specific options.
        new_order_deal_enabletrue()
        '返送された現地コードを取得
        marketCd = ""
        ' fncGetMarketCd returns the market of the response and also fills marketCd by reference.
        ' The token call below splits that second value on commas.
        responseMarketCd = fncGetMarketCd(inputdata, marketCd)

        '出来高取得用の設定
        parm(1) = "dscrNm"
        ' parm(1) and parmcount tell fncGetSendParm which key to pull from inputdata. Its value
        ' comes back in outvalue(1), which gives the name shown in meigaramei.
        parmcount = 1
        Dim SendParm As String
        SendParm = fncGetSendParm(inputdata)
        meigaramei.Text = outvalue(1)
        '市場区分
        marketCd_Option(0).Enabled = False
        ' All four market options start disabled. Only the markets listed in marketCd are enabled
        ' again, so the option checked below can end up checked but disabled.
        marketCd_Option(1).Enabled = False
        marketCd_Option(2).Enabled = False
        marketCd_Option(3).Enabled = False
        ' Codes map to options as 1→0, 2→1, 5→2 and 9→3. Any other code checks option 0.
        If responseMarketCd = 1 Then
            '東証(東証マザーズは東証でOK,ジャスダックは除外)
            marketCd_Option(0).Checked = True
        ElseIf responseMarketCd = 2 Then
            '大証
            marketCd_Option(1).Checked = True
        ElseIf responseMarketCd = 5 Then
            '名証
            marketCd_Option(2).Checked = True
        ElseIf responseMarketCd = 9 Then
            'ジャスダック
            marketCd_Option(3).Checked = True
        Else
            '不明
            marketCd_Option(0).Checked = True
        End If
        ' token fills store with the comma-separated pieces and puts their count in storeCount.
        ' The loop reads from index 1, so "1,9" enables options 0 and 3 and leaves 1 and 2
        ' disabled.
        token(marketCd, ",", store, storeCount)
        'RWでボタン制御
        For i = 1 To storeCount
            If store(i) = "1" Then
                '東証
                marketCd_Option(0).Enabled = True
            ElseIf store(i) = "2" Then
                '大証
                marketCd_Option(1).Enabled = True
            ElseIf store(i) = "5" Then
                '名証
                marketCd_Option(2).Enabled = True
            ElseIf store(i) = "9" Then
                'ジャスダック
                marketCd_Option(3).Enabled = True
            End If
        Next i

        '信用入力の場合
        If Deal_Option(0).Checked = True Then
            ' On margin entry these three options are disabled, and nothing later in this routine
            ' enables them again.
            tradeType_Option(1).Enabled = False
            mgnMaturityCd_Option(0).Enabled = False
            mgnMaturityCd_Option(1).Enabled = False
        End If

        '株価データを取得
        Dim responseKabukaTougetsu As String
        Dim responseKabukaTonogetsu As String
        Dim responseKabukaRaigetsu As String
        Dim responseKabukaTougetsuday As String
        Dim responseKabukaBuyRegOrder As String
        Dim responseSpecialTerm As String
        Dim responseIphan As String
        Dim responseiufukuty As String
        Dim responseKakusyucd_01 As String
        Dim responseTangenj_01 As String
        Dim responseMincode_01 As String
        ' The outputs start empty, so any field that subGetKabuka leaves unset shows as blank
        ' text.
        responseKabukaTougetsu = ""
        responseKabukaTonogetsu = ""
        responseKabukaRaigetsu = ""
        responseKabukaTougetsuday = ""
        responseKabukaBuyRegOrder = ""
        responseSpecialTerm = ""
        responseIphan = ""
        responseiufukuty = ""
        responseKakusyucd_01 = ""
        responseTangenj_01 = ""
        responseMincode_01 = ""
        subGetKabuka(inputdata, responseKabukaTougetsu, responseKabukaTonogetsu, responseKabukaRaigetsu, responseKabukaTougetsuday, responseKabukaBuyRegOrder, responseSpecialTerm, responseIphan, responseiufukuty, responseKakusyucd_01, responseTangenj_01, responseMincode_01)
        kakaku_Text(0).Text = responseKabukaTougetsu
        kakaku_Text(1).Text = responseKabukaTonogetsu
        kakaku_Text(2).Text = responseKabukaRaigetsu
        kakaku_Text(3).Text = responseKabukaTougetsuday
        kakaku_Text(4).Text = responseSpecialTerm
        ' OLE colours are BGR. A positive change such as "+12" shows in &HFF (red), a negative one
        ' in &HFF0000 (blue), and zero or non-numeric text in system colour index 8 (window text).
        ' IsNumeric guards CDec from throwing.
        If IsNumeric(responseSpecialTerm) Then
            If CDec(responseSpecialTerm) > 0 Then
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
            ElseIf CDec(responseSpecialTerm) = 0 Then
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
            Else
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
            End If
        Else
            kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        End If
        kakaku_Text(5).Text = responseKabukaBuyRegOrder
        '価格帯情報取得
        Dim lngKanagaku(16) As String
        Dim strKanagaku(16) As String
        Dim intKanagaku(16) As String
        ' The three arrays, indexed 0 to 16, are filled by reference. Index 0 is never read.
        subGetKehaine(inputdata, lngKanagaku, strKanagaku, intKanagaku)
        ' Counts the non-empty entries among lngKanagaku(1..15) to decide how far down to start
        ' writing the board.
        imax = 0
        For i = 1 To 15
            If lngKanagaku(i) <> "" Then
                imax = imax + 1
            End If
        Next i
        ' With fewer than 8 entries, the offset is set so the last counted entry lands on control
        ' 7. For example, 3 entries give imax 5: entries 1–3 go to controls 5–7 and entries 4 to
        ' 11 go to controls 8–15.
        If imax >= 8 Then
            imax = 0
        Else
            imax = 8 - imax
        End If
        For i = 1 To 16 - imax
            ' Controls below index imax are not written in this pass, so they keep their earlier
            ' text.
            uri_Text(CShort(i - 1 + imax)).Text = lngKanagaku(i)
            kehaine_Text(CShort(i - 1 + imax)).Text = strKanagaku(i)
            kai_Text(CShort(i - 1 + imax)).Text = intKanagaku(i)
        Next i

        '銘柄に関するお知らせ(個別銘柄選択時)
        If responseIphan = "" Then
            deal_Frame.Text = "売買条件"
        Else
            deal_Frame.Text = "売買条件　　【銘柄に関するお知らせ：" & responseIphan & " 】"
        End If

        ' The label texts are the returned strings joined with unit suffixes, without any number
        ' formatting.
        tangen_Label.Text = responseKakusyucd_01 & " 株"
        nehaba_Label.Text = responseTangenj_01 & " 円 ～　" & responseMincode_01 & " 円"
        yoryoku_Label.Text = responseiufukuty & " 円"

    End Sub

    '新規発注再表示ボタン(銘柄入力)
    Private Sub new_order_form_Change2(ByRef inputdata As String)
        ' Re-display variant for a typed code. Name and market come from the fncGet*2 helpers
        ' instead of parm and outvalue, and only board rows 7 and 8 are rewritten.
        Dim marketCd As String
        Dim responseMarketCd As Short
        Dim store(100) As String
        Dim i As Short
        Dim j As Short
        Dim lngKanagaku(16) As String
        Dim strKanagaku(16) As String
        Dim intKanagaku(16) As String

        '新規発注画面を表示前に、入庫してる株価を保存
        NewOrderFormResponseText = inputdata

        new_order_deal_enabletrue()
        '返送された現地コードを取得
        marketCd = ""
        ' Same contract as fncGetMarketCd: it returns the numeric market and fills marketCd with a
        ' comma list.
        responseMarketCd = fncGetMarketCd2(inputdata, marketCd)

        '出来高取得用の設定
        meigaramei.Text = fncGetDscrNm(inputdata)
        '市場区分
        marketCd_Option(0).Enabled = False
        marketCd_Option(1).Enabled = False
        marketCd_Option(2).Enabled = False
        marketCd_Option(3).Enabled = False
        Dim marketCd2 As String
        ' Besides checking the option, each branch picks a letter suffix. An unknown code is
        ' treated like code 1.
        If responseMarketCd = 1 Then
            '東証(東証マザーズは東証でOK,ジャスダックは除外)
            marketCd_Option(0).Checked = True
            marketCd2 = "T"
        ElseIf responseMarketCd = 2 Then
            '大証
            marketCd_Option(1).Checked = True
            marketCd2 = "O"
        ElseIf responseMarketCd = 5 Then
            '名証
            marketCd_Option(2).Checked = True
            marketCd2 = "NJ"
        ElseIf responseMarketCd = 9 Then
            'ジャスダック
            marketCd_Option(3).Checked = True
            marketCd2 = "JQ"
        Else
            '不明
            marketCd_Option(0).Checked = True
            marketCd2 = "T"
        End If
        Dim ttt As String
        ' Joins the code text and suffix with a slash. For code text "1234" on market 1 this gives
        ' "1234/T".
        ttt = meigara_code.Text & "/" & marketCd2

        ' Here the count goes into the Short j, and the loop runs from 1 to j.
        token(marketCd, ",", store, j)
        'RWでボタン制御
        For i = 1 To j
            If store(i) = "1" Then
                '東証
                marketCd_Option(0).Enabled = True
            ElseIf store(i) = "2" Then
                '大証
                marketCd_Option(1).Enabled = True
            ElseIf store(i) = "5" Then
                '名証
                marketCd_Option(2).Enabled = True
            ElseIf store(i) = "9" Then
                'ジャスダック
                marketCd_Option(3).Enabled = True
            End If
        Next i

        '信用入力の場合
        If Deal_Option(0).Checked = True Then
            tradeType_Option(1).Enabled = False
            mgnMaturityCd_Option(0).Enabled = False
            mgnMaturityCd_Option(1).Enabled = False
        End If

        '株価データを取得
        Dim responseKabukaTougetsu As String
        Dim responseKabukaTonogetsu As String
        Dim responseKabukaRaigetsu As String
        Dim responseKabukaTougetsuday As String
        Dim responseKabukaBuyRegOrder As String
        Dim responseSpecialTerm As String
        Dim responseIphan As String
        Dim responseiufukuty As String
        Dim responseKakusyucd_01 As String
        Dim responseTangenj_01 As String
        Dim responseMincode_01 As String
        Dim responseGyakuhiuriurioneNeshoka As String
        Dim responseGyakuhiuriurioneNebika As String
        Dim responseGyakuhiumakainioneNeshonu As String
        Dim responseGyakuhiumakainioneNebinu As String
        responseKabukaTougetsu = ""
        responseKabukaTonogetsu = ""
        responseKabukaRaigetsu = ""
        responseKabukaTougetsuday = ""
        responseKabukaBuyRegOrder = ""
        responseSpecialTerm = ""
        responseIphan = ""
        responseiufukuty = ""
        responseKakusyucd_01 = ""
        responseTangenj_01 = ""
        responseMincode_01 = ""
        responseGyakuhiuriurioneNeshoka = ""
        responseGyakuhiuriurioneNebika = ""
        responseGyakuhiumakainioneNeshonu = ""
        responseGyakuhiumakainioneNebinu = ""
        ' Passes four extra outputs that carry the best prices on each side into board rows 7 and
        ' 8.
        subGetKabuka2(inputdata, responseKabukaTougetsu, responseKabukaTonogetsu, responseKabukaRaigetsu, responseKabukaTougetsuday, responseKabukaBuyRegOrder, responseSpecialTerm, responseIphan, responseiufukuty, responseKakusyucd_01, responseTangenj_01, responseMincode_01, responseGyakuhiuriurioneNeshoka, responseGyakuhiuriurioneNebika, responseGyakuhiumakainioneNeshonu, responseGyakuhiumakainioneNebinu)
        kakaku_Text(0).Text = responseKabukaTougetsu
        kakaku_Text(1).Text = responseKabukaTonogetsu
        kakaku_Text(2).Text = responseKabukaRaigetsu
        kakaku_Text(3).Text = responseKabukaTougetsuday
        kakaku_Text(4).Text = responseSpecialTerm
        If IsNumeric(responseSpecialTerm) Then
            If CDec(responseSpecialTerm) > 0 Then
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
            ElseIf CDec(responseSpecialTerm) = 0 Then
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
            Else
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
            End If
        Else
            kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        End If
        kakaku_Text(5).Text = responseKabukaBuyRegOrder
        ' Only rows 7 and 8 are written. The other board controls keep the text they already had.
        uri_Text(7).Text = responseGyakuhiuriurioneNebika
        kehaine_Text(7).Text = responseGyakuhiuriurioneNeshoka
        kai_Text(8).Text = responseGyakuhiumakainioneNebinu
        kehaine_Text(8).Text = responseGyakuhiumakainioneNeshonu

        '銘柄に関するお知らせ(個別銘柄選択時)
        If responseIphan = "" Then
            deal_Frame.Text = "売買条件"
        Else
            deal_Frame.Text = "売買条件　　【銘柄に関するお知らせ：" & responseIphan & " 】"
        End If

        tangen_Label.Text = responseKakusyucd_01 & " 株"
        nehaba_Label.Text = responseTangenj_01 & " 円 ～　" & responseMincode_01 & " 円"
        yoryoku_Label.Text = responseiufukuty & " 円"

    End Sub

    '新規発注再表示ボタン(TOPIX,日経225先物)
    Private Sub new_order_form_Change2f(ByRef inputdata As String, ByRef meigaracode As String)
        ' Futures re-display from an existing response. It enables OrderMarket_Combo, and the
        ' maturity and account options are disabled after new_order_deal_enabletrue has enabled
        ' them.
        Dim store(100) As String
        Dim storeCount As Short
        Dim responseKabukaTougetsu As String
        Dim responseKabukaTonogetsu As String
        Dim responseKabukaRaigetsu As String
        Dim responseKabukaTougetsuday As String
        Dim responseKabukaBuyRegOrder As String
        Dim responseSpecialTerm As String
        Dim responseIphan As String
        Dim responseiufukuty As String
        Dim responseKakusyucd_01 As String
        Dim responseTangenj_01 As String
        Dim responseMincode_01 As String
        Dim lngKanagaku(16) As String
        Dim strKanagaku(16) As String
        Dim intKanagaku(16) As String

        '新規発注画面を表示前に、入庫してる株価を保存
        NewOrderFormResponseText = inputdata

        new_order_deal_enabletrue()
        OrderMarket_Combo.Enabled = True
        ' The passed code is written into meigara_code first, because the name and unit choices
        ' below test meigara_code.Text.
        meigara_code.Text = meigaracode
        mgnMaturityCd_Option(0).Enabled = False
        mgnMaturityCd_Option(1).Enabled = False
        accountCd_Option(0).Enabled = False
        accountCd_Option(1).Enabled = False

        '株価データを取得
        responseKabukaTougetsu = ""
        responseKabukaTonogetsu = ""
        responseKabukaRaigetsu = ""
        responseKabukaTougetsuday = ""
        responseKabukaBuyRegOrder = ""
        responseSpecialTerm = ""
        responseIphan = ""
        responseiufukuty = ""
        responseKakusyucd_01 = ""
        responseTangenj_01 = ""
        responseMincode_01 = ""
        ' subGetKabuka2f fills both the price fields and the board arrays. Only elements 5 and 6
        ' of the arrays are used below.
        subGetKabuka2f(inputdata, responseKabukaTougetsu, responseKabukaTonogetsu, responseKabukaRaigetsu, responseKabukaTougetsuday, responseKabukaBuyRegOrder, responseSpecialTerm, responseIphan, responseiufukuty, responseKakusyucd_01, responseTangenj_01, responseMincode_01, lngKanagaku, strKanagaku, intKanagaku)
        ' responseIphan is split on "/", and its second piece (store(2)) becomes the month shown
        ' in brackets after the name.
        token(responseIphan, "/", store, storeCount)
        ' Five codes get their own name. Any other code gets the same name as 1005.
        If meigara_code.Text = "1006" Then
            meigaramei.Text = "日経２２５先物（" & store(2) & "月）"
        ElseIf meigara_code.Text = "1005" Then
            meigaramei.Text = "日経２２５ミニ（" & store(2) & "月）"
        ElseIf meigara_code.Text = "1007" Then
            meigaramei.Text = "ＴＯＰＩＸ先物（" & store(2) & "月）"
        ElseIf meigara_code.Text = "1008" Then
            meigaramei.Text = "ＴＯＰＩＸミニ（" & store(2) & "月）"
        ElseIf meigara_code.Text = "1009" Then
            meigaramei.Text = "東証マザーズ（" & store(2) & "月）"
        Else
            meigaramei.Text = "日経２２５ミニ（" & store(2) & "月）"
        End If
        kakaku_Text(0).Text = responseKabukaTougetsu
        kakaku_Text(1).Text = responseKabukaTonogetsu
        kakaku_Text(2).Text = responseKabukaRaigetsu
        kakaku_Text(3).Text = responseKabukaTougetsuday
        kakaku_Text(4).Text = responseSpecialTerm
        If IsNumeric(responseSpecialTerm) Then
            If CDec(responseSpecialTerm) > 0 Then
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
            ElseIf CDec(responseSpecialTerm) = 0 Then
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
            Else
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
            End If
        Else
            kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        End If
        kakaku_Text(5).Text = responseKabukaBuyRegOrder
        ' Element 5 feeds row 7 on one side and element 6 feeds row 8 on the other.
        uri_Text(7).Text = lngKanagaku(5)
        kehaine_Text(7).Text = strKanagaku(5)
        kai_Text(8).Text = intKanagaku(6)
        kehaine_Text(8).Text = strKanagaku(6)

        If responseIphan = "" Then
            deal_Frame.Text = "売買条件"
        Else
            ' This caption wraps responseIphan in brackets only, without the notice prefix used
            ' for stocks.
            deal_Frame.Text = "売買条件　　【　" & responseIphan & "　 】"
        End If

        ' Futures units are shown with "枚". Code 1009 shows its price range in "pt", and every
        ' other code in "円".
        tangen_Label.Text = responseKakusyucd_01 & " 枚"
        If meigara_code.Text = "1009" Then
            nehaba_Label.Text = responseTangenj_01 & " pt ～　" & responseMincode_01 & " pt"
        Else
            nehaba_Label.Text = responseTangenj_01 & " 円 ～　" & responseMincode_01 & " 円"
        End If
        yoryoku_Label.Text = responseiufukuty & " 円"

    End Sub

    '新規発注画面表示後の再表示ボタン
    Private Sub new_order_form_Change3(ByRef inputdata As String, ByRef yoryoku As String)
        ' Re-display after the panel is already open. Markets here are letter codes (TKY, NGY,
        ' NDJ, OTC), and responseMarketCd is a String.
        Dim marketCd As String
        Dim store(100) As String
        Dim responseMarketCd As String
        Dim i As Integer
        Dim imax As Integer
        Dim storeCount As Short
        Dim responseKabukaTougetsu As String
        Dim responseKabukaTonogetsu As String
        Dim responseKabukaRaigetsu As String
        Dim responseKabukaTougetsuday As String
        Dim responseKabukaBuyRegOrder As String
        Dim responseSpecialTerm As String
        Dim responseIphan As String
        Dim responseTangenj_01 As String
        Dim responseMincode_01 As String
        Dim responseiufukuty As String


        '新規発注画面を表示前に、入庫してる株価を保存
        NewOrderFormResponseText = inputdata

        new_order_deal_enabletrue()
        '返送された現地コードを取得
        meigaramei.Text = fncGetDscrNm3(inputdata)
        '市場区分
        If Deal_Option(0).Checked = True Then
            marketCd = ""
            responseMarketCd = fncGetMarketCd3(inputdata, marketCd)
            marketCd_Option(0).Enabled = False
            marketCd_Option(1).Enabled = False
            marketCd_Option(2).Enabled = False
            marketCd_Option(3).Enabled = False

            token(marketCd, ",", store, storeCount)
            'RWでボタン制御
            For i = 1 To storeCount
                If store(i) = "TKY" Then
                    '東証(マザーズ、ジャスダックは除外)
                    marketCd_Option(0).Enabled = True
                ElseIf store(i) = "NGY" Then
                    '大証
                    marketCd_Option(1).Enabled = True
                ElseIf store(i) = "NDJ" Then
                    '名証
                    marketCd_Option(2).Enabled = True
                ElseIf store(i) = "OTC" Then
                    'ジャスダック
                    marketCd_Option(3).Enabled = True
                End If
            Next i
        Else
            parm(1) = "exchange_code"
            parmcount = 1
            Dim SendParm As String
            SendParm = fncGetSendParm(inputdata)
            responseMarketCd = outvalue(1)
            marketCd_Option(0).Enabled = False
            marketCd_Option(1).Enabled = False
            marketCd_Option(2).Enabled = False
            marketCd_Option(3).Enabled = False
        End If
        ' The matched option is both checked and enabled, so on the cash path it is the only
        ' market that can be selected. An unknown code selects option 0.
        If responseMarketCd = "TKY" Then
            '東証(マザーズ、ジャスダックは除外)
            marketCd_Option(0).Checked = True
            marketCd_Option(0).Enabled = True
        ElseIf responseMarketCd = "NGY" Then
            '大証
            marketCd_Option(1).Checked = True
            marketCd_Option(1).Enabled = True
        ElseIf responseMarketCd = "NDJ" Then
            '名証
            marketCd_Option(2).Checked = True
            marketCd_Option(2).Enabled = True
        ElseIf responseMarketCd = "OTC" Then
            'ジャスダック
            marketCd_Option(3).Checked = True
            marketCd_Option(3).Enabled = True
        Else
            '不明
            marketCd_Option(0).Checked = True
            marketCd_Option(0).Enabled = True
        End If

        '信用入力の場合
        If Deal_Option(0).Checked = True Then
            tradeType_Option(1).Enabled = False
            mgnMaturityCd_Option(0).Enabled = False
            mgnMaturityCd_Option(1).Enabled = False
        Else
            ' Account type follows MgnAccountCd3: "一般" selects option 0 and anything else option
            ' 1. Both options are then locked.
            If MgnAccountCd3 = "一般" Then
                accountCd_Option(0).Checked = True
            Else
                accountCd_Option(1).Checked = True
            End If
            accountCd_Option(0).Enabled = False
            accountCd_Option(1).Enabled = False
        End If

        '株価データを取得
        responseKabukaTougetsu = ""
        responseKabukaTonogetsu = ""
        responseKabukaRaigetsu = ""
        responseKabukaTougetsuday = ""
        responseKabukaBuyRegOrder = ""
        responseSpecialTerm = ""
        responseIphan = ""
        responseTangenj_01 = ""
        responseMincode_01 = ""
        responseiufukuty = ""
        ' Positions, not names, decide what each local gets. Compared with new_order_form_Change,
        ' the last four slots go to yoryoku, then the unit, then the two range bounds, as the
        ' label lines show. yoryoku is ByRef, so the caller's variable receives the value.
        subGetKabuka3(inputdata, _
        responseKabukaTougetsu, _
        responseKabukaTonogetsu, _
        responseKabukaRaigetsu, _
        responseKabukaTougetsuday, _
        responseKabukaBuyRegOrder, _
        responseSpecialTerm, _
        responseIphan, _
        yoryoku, _
        responseTangenj_01, _
        responseMincode_01, _
        responseiufukuty)
        kakaku_Text(0).Text = responseKabukaTougetsu
        kakaku_Text(1).Text = responseKabukaTonogetsu
        kakaku_Text(2).Text = responseKabukaRaigetsu
        kakaku_Text(3).Text = responseKabukaTougetsuday
        kakaku_Text(4).Text = responseSpecialTerm
        If IsNumeric(responseSpecialTerm) Then
            If CDec(responseSpecialTerm) > 0 Then
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
            ElseIf CDec(responseSpecialTerm) = 0 Then
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
            Else
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
            End If
        Else
            kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        End If
        kakaku_Text(5).Text = responseKabukaBuyRegOrder
        '価格帯情報取得
        Dim lngKanagaku(16) As String
        Dim strKanagaku(16) As String
        Dim intKanagaku(16) As String
        ' Same offset rule as in new_order_form_Change: with fewer than 8 entries, the last
        ' counted entry lands on control 7.
        subGetKehaine3(inputdata, lngKanagaku, strKanagaku, intKanagaku)
        imax = 0
        For i = 1 To 15
            If lngKanagaku(i) <> "" Then
                imax = imax + 1
            End If
        Next i
        If imax >= 8 Then
            imax = 0
        Else
            imax = 8 - imax
        End If
        For i = 1 To 16 - imax
            uri_Text(CShort(i - 1 + imax)).Text = lngKanagaku(i)
            kehaine_Text(CShort(i - 1 + imax)).Text = strKanagaku(i)
            kai_Text(CShort(i - 1 + imax)).Text = intKanagaku(i)
        Next i

        '銘柄に関するお知らせ(個別銘柄選択時)
        If responseIphan = "" Then
            deal_Frame.Text = "売買条件"
        Else
            deal_Frame.Text = "売買条件　　【銘柄に関するお知らせ：" & responseIphan & " 】"
        End If

        tangen_Label.Text = responseTangenj_01 & " 株"
        nehaba_Label.Text = responseMincode_01 & " 円 ～　" & responseiufukuty & " 円"
        yoryoku_Label.Text = yoryoku & " 円"

    End Sub

    '新規発注再表示ボタン(TOPIX,日経225先物)
    Private Sub new_order_form_Change3f(ByRef inputdata As String, ByRef meigaracode As String, ByRef yoryoku As String)
        ' Futures re-display that fetches live market data over HTTP instead of reading it from
        ' inputdata. Position and expiry text come from the Futures* fields.
        Dim store(100) As String

        '新規発注画面を表示前に、入庫してる株価を保存
        NewOrderFormResponseText = inputdata

        new_order_deal_enabletrue()
        OrderMarket_Combo.Enabled = True
        meigara_code.Text = meigaracode
        mgnMaturityCd_Option(0).Enabled = False
        mgnMaturityCd_Option(1).Enabled = False
        accountCd_Option(0).Enabled = False
        accountCd_Option(1).Enabled = False

        '株価データを取得
        Dim responseKabukaTougetsu As String = ""
        Dim responseKabukaTonogetsu As String = ""
        Dim responseKabukaRaigetsu As String = ""
        Dim responseKabukaTougetsuday As String = ""
        Dim responseKabukaBuyRegOrder As String = ""
        Dim responseSpecialTerm As String = ""
        Dim responseZenjitsuNe As String = ""
        Dim responseIphan As String = ""
        Dim responseTangenj_01 As String = "1"
        Dim responseMincode_01 As String = "-"
        Dim responseiufukuty As String = "-"
        Dim responseGyakuhiuriurioneNeshoka As String = ""
        Dim responseGyakuhiumakainioneNeshonu As String = ""
        Dim responseGyakuhiuriurioneNebika As String = ""
        Dim responseGyakuhiumakainioneNebinu As String = ""
        Dim futuresMonth As String
        ' The product code is used both in the query string and, through its characters 4–5, as
        ' the month shown in the name.
        Dim productCode As String = fncGetFtProductCode3(inputdata, meigaracode)
        strURI = BrokerUrl(3) & "/fopwebpresen/json/MarketData.do?productCode=" & productCode
        ' GetoHttp has to run before subGetKabuka3f, because the response is handed over in the
        ' module field Module1.ObjWebResponse rather than as a return value.
        GetoHttp(strURI, "Get_先物株価表示")
        subGetKabuka3f(Module1.ObjWebResponse, responseKabukaTougetsu, responseKabukaTonogetsu, responseKabukaRaigetsu, responseKabukaTougetsuday, responseKabukaBuyRegOrder, responseZenjitsuNe, responseGyakuhiuriurioneNeshoka, responseGyakuhiumakainioneNeshonu)
        ' Copies NewOrderFormResponseText back into the caller's by-ref argument. If nothing has
        ' changed that field since the start, this is the value saved at the top.
        inputdata = NewOrderFormResponseText
        ' The change is the current price minus the previous one. For example, "27500" and "27350"
        ' give "150", shown in red. If either value is not numeric, "-" is shown in the default
        ' colour.
        If IsNumeric(responseKabukaTougetsuday) And IsNumeric(responseZenjitsuNe) Then
            responseSpecialTerm = CStr(CDbl(responseKabukaTougetsuday) - CDbl(responseZenjitsuNe))
        Else
            responseSpecialTerm = "-"
        End If
        ' For a product code whose 4th and 5th characters are "09", the name ends in "（09月）".
        futuresMonth = Mid(productCode, 4, 2)
        ' Only code 1006 uses the large-contract position fields, and every other code uses the
        ' Mini fields. Futures_Option(0) chooses between contract 1 and contract 2, and both sizes
        ' share the same Limitday field.
        If meigara_code.Text = "1006" Then
            meigaramei.Text = "日経２２５先物（" & futuresMonth & "月）"
            If Futures_Option(0).Checked = True Then
                responseIphan = "買建：" & Futures1KaiPositionValue & "枚　売建：" & Futures1UriPositionValue & "枚　最終日：" & Futures1Limitday
            Else
                responseIphan = "買建：" & Futures2KaiPositionValue & "枚　売建：" & Futures2UriPositionValue & "枚　最終日：" & Futures2Limitday
            End If
        Else
            meigaramei.Text = "日経２２５ミニ（" & futuresMonth & "月）"
            If Futures_Option(0).Checked = True Then
                responseIphan = "買建：" & Futures1MiniKaiPositionValue & "枚　売建：" & Futures1MiniUriPositionValue & "枚　最終日：" & Futures1Limitday
            Else
                responseIphan = "買建：" & Futures2MiniKaiPositionValue & "枚　売建：" & Futures2MiniUriPositionValue & "枚　最終日：" & Futures2Limitday
            End If
        End If
        kakaku_Text(0).Text = responseKabukaTougetsu
        kakaku_Text(1).Text = responseKabukaTonogetsu
        kakaku_Text(2).Text = responseKabukaRaigetsu
        kakaku_Text(3).Text = responseKabukaTougetsuday
        kakaku_Text(4).Text = responseSpecialTerm
        If IsNumeric(responseSpecialTerm) Then
            If CDec(responseSpecialTerm) > 0 Then
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
            ElseIf CDec(responseSpecialTerm) = 0 Then
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
            Else
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
            End If
        Else
            kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        End If
        kakaku_Text(5).Text = responseKabukaBuyRegOrder
        ' Nebika and Nebinu are never filled, so uri_Text(7) and kai_Text(8) are cleared here.
        ' Only the two prices in kehaine_Text(7) and (8) come from the response.
        uri_Text(7).Text = responseGyakuhiuriurioneNebika
        kehaine_Text(7).Text = responseGyakuhiuriurioneNeshoka
        kehaine_Text(8).Text = responseGyakuhiumakainioneNeshonu
        kai_Text(8).Text = responseGyakuhiumakainioneNebinu

        If responseIphan = "" Then
            deal_Frame.Text = "売買条件"
        Else
            deal_Frame.Text = "売買条件　　【　" & responseIphan & "　 】"
        End If

        ' yoryoku is shown exactly as the caller passed it, since nothing in this routine changes
        ' it.
        tangen_Label.Text = responseTangenj_01 & " 枚"
        nehaba_Label.Text = responseMincode_01 & " 円 ～　" & responseiufukuty & " 円"
        yoryoku_Label.Text = yoryoku & " 円"

    End Sub
End Class
