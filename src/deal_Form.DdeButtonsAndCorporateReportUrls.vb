' Handles the form's DDE quote buttons, an administrator-only setting for the time-correction
' interval, and the parsing of company report pages into comma-separated records. Each of the two
' quote panels has its own button. Its Click handler turns DDE fetching on or off for that panel's
' stock code through PreDdeConnect or DdeDisConnect with id 0 or 1, while a Ctrl+Shift right-click
' sets the panel's second-brand flags. The fnc functions run a single-line, case-insensitive regex
' over page text. All but fncGetCorporateReportUrl return one line headed by the stock code,
' filling in "0" or empty text where a value is missing. CorporateReport_Button_Click wraps
' CorporateReport with AgentSpeakStop and the button's Enabled state.
Option Strict Off
Option Explicit On
Imports System.Text.RegularExpressions
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Only a right click with Ctrl and Shift held, and only when administratorpasscheck is set,
    ''' opens the interval prompt; the left-click branch and every other combination do nothing.
    ''' Comparing with (Keys.Control Or Keys.Shift) requires exactly those two modifiers, so also
    ''' holding Alt fails the test.
    ''' </summary>
    Private Sub getButton_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles getButton.MouseDown
        Dim asyncstart As String
        If Control.ModifierKeys = (Keys.Control Or Keys.Shift) Then
            If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
            ElseIf eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
                If administratorpasscheck Then
                    ' The current NTPInterval is offered as the default. InputBox returns an empty
                    ' string on Cancel, which IsNumeric rejects, so cancelling keeps the old
                    ' interval and caption.
                    asyncstart = InputBox("時刻補正の間隔を数字（単位：分）で入力して下さい。", "株てくおーと", NTPInterval)
                    If IsNumeric(asyncstart) Then
                        NTPInterval = asyncstart
                        ' 0 is shown as "no time correction"; any other value is written into the
                        ' GroupBox2 caption in minutes, e.g. entering 30 gives a caption ending
                        ' "時刻補正間隔：30分)".
                        If NTPInterval = 0 Then
                            GroupBox2.Text = "時刻補正情報（時刻補正無し)"
                        Else
                            GroupBox2.Text = "時刻補正情報（時刻補正間隔：" & NTPInterval & "分)"
                        End If
                    Else
                    End If
                Else
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Wraps DdeConnect so that a WebException, a UriFormatException or any other exception is
    ''' caught and discarded; the caller gets no indication of failure, and any mode flag it set
    ''' beforehand stays as it was. id selects the panel, 0 for the first and 1 for the second,
    ''' matching the ids given to DdeDisConnect.
    ''' </summary>
    Private Sub PreDdeConnect(ByVal meigaracode As String, ByVal id As Integer)

        '開始時にＤＤＥよりの呼び出し
        Try
            DdeConnect(meigaracode, id)
        Catch ex As System.Net.WebException
        Catch ex As System.UriFormatException
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Does nothing while meigara_code is empty. Yes sets DdeMode before connecting slot 0; No
    ''' clears it and disconnects slot 0; Cancel leaves both the flag and the connection unchanged.
    ''' </summary>
    Private Sub dde_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dde_Command.Click
        If meigara_code.Text <> "" Then
            Select Case MsgBox(meigaramei.Text & "（" & meigara_code.Text & "）の気配値をＤＤＥで取得しますか？" & vbCrLf & vbCrLf & "はい：ＤＤＥで取得する。" & vbCrLf & "いいえ：ＤＤＥでの取得を中止する。" & vbCrLf & "キャンセル：何もしない。", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Information, "株てくおーと")
                Case MsgBoxResult.Yes
                    DdeMode = True
                    'ＤＤＥ取得可
                    Call PreDdeConnect(meigara_code.Text, 0)
                Case MsgBoxResult.No
                    DdeMode = False
                    'ＤＤＥ取得を中止する。
                    Call DdeDisConnect(0)
                Case MsgBoxResult.Cancel
                    '何もしない
            End Select
        Else
        End If

    End Sub

    ''' <summary>
    ''' Same flow as dde_Command_Click but bound to the second panel's fields, DdeMode2 and slot 1;
    ''' a change to one handler usually needs the same change in the other.
    ''' </summary>
    Private Sub dde2_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dde2_Command.Click
        If meigara_code2.Text <> "" Then
            Select Case MsgBox(meigaramei2.Text & "（" & meigara_code2.Text & "）の気配値をＤＤＥで取得しますか？" & vbCrLf & vbCrLf & "はい：ＤＤＥで取得する。" & vbCrLf & "いいえ：ＤＤＥでの取得を中止する。" & vbCrLf & "キャンセル：何もしない。", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Information, "株てくおーと")
                Case MsgBoxResult.Yes
                    DdeMode2 = True
                    'ＤＤＥ取得可
                    Call PreDdeConnect(meigara_code2.Text, 1)
                Case MsgBoxResult.No
                    DdeMode2 = False
                    'ＤＤＥ取得を中止する。
                    Call DdeDisConnect(1)
                Case MsgBoxResult.Cancel
                    '何もしない
            End Select
        Else
        End If

    End Sub
    ''' <summary>
    ''' Admin-only Ctrl+Shift right-click setting for the first panel. Yes turns on SecondBrandDde.
    ''' When fxddeserverid is 1, a second question chooses DollDde (Yes: dollar, No: Dow futures);
    ''' for any other server id DollDde is forced True without asking. No clears SecondBrandDde and
    ''' leaves DollDde untouched. The empty Else branches are not reached because both boxes are
    ''' YesNo.
    ''' </summary>
    Private Sub dde_Command_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles dde_Command.MouseDown
        Dim ans As MsgBoxResult
        If administratorpasscheck Then
            If Control.ModifierKeys = (Keys.Control Or Keys.Shift) Then
                If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
                ElseIf eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
                    ans = MsgBox("第二銘柄の気配値をＤＤＥで取得しますか？" & vbCrLf & vbCrLf & "はい：ＤＤＥで取得する。" & vbCrLf & "いいえ：ＤＤＥで取得しない。", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "株てくおーと")
                    If ans = MsgBoxResult.Yes Then
                        SecondBrandDde = True
                        If fxddeserverid = 1 Then
                            ans = MsgBox("第二銘柄はドルを取得しますか？" & vbCrLf & vbCrLf & "はい：ドルを取得する。" & vbCrLf & "いいえ：ダウ先物を取得する。", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "株てくおーと")
                            If ans = MsgBoxResult.Yes Then
                                DollDde = True
                            ElseIf ans = MsgBoxResult.No Then
                                DollDde = False
                            Else
                            End If
                        Else
                            DollDde = True
                        End If
                    ElseIf ans = MsgBoxResult.No Then
                        SecondBrandDde = False
                    Else
                    End If
                End If
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Mirror of dde_Command_MouseDown that writes SecondBrandDde2 and DollDde2 instead; the prompt
    ''' texts are identical to the first panel's.
    ''' </summary>
    Private Sub dde2_Command_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles dde2_Command.MouseDown
        Dim ans As MsgBoxResult
        If administratorpasscheck Then
            If Control.ModifierKeys = (Keys.Control Or Keys.Shift) Then
                If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
                ElseIf eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
                    ans = MsgBox("第二銘柄の気配値をＤＤＥで取得しますか？" & vbCrLf & vbCrLf & "はい：ＤＤＥで取得する。" & vbCrLf & "いいえ：ＤＤＥで取得しない。", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "株てくおーと")
                    If ans = MsgBoxResult.Yes Then
                        SecondBrandDde2 = True
                        If fxddeserverid = 1 Then
                            ans = MsgBox("第二銘柄はドルを取得しますか？" & vbCrLf & vbCrLf & "はい：ドルを取得する。" & vbCrLf & "いいえ：ダウ先物を取得する。", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "株てくおーと")
                            If ans = MsgBoxResult.Yes Then
                                DollDde2 = True
                            ElseIf ans = MsgBoxResult.No Then
                                DollDde2 = False
                            Else
                            End If
                        Else
                            DollDde2 = True
                        End If
                    ElseIf ans = MsgBoxResult.No Then
                        SecondBrandDde2 = False
                    Else
                    End If
                End If
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Returns the path of the link whose text is 業績・株主構成, without its leading /oms; e.g. &lt;a
    ''' href="/oms/abc?x=1"&gt;業績・株主構成 yields "/abc?x=1". The greedy leading .* pushes the match
    ''' start as late as possible, so it anchors at the last href="/oms that still has the label
    ''' after it. No match returns an empty string.
    ''' </summary>
    Private Function fncGetCorporateReportUrl(ByRef inputdata As String) As String
        Dim pattern As String
        Dim r As Regex
        Dim m As Match
        Dim s As String

        pattern = ".*href=""/oms(?<url>.*?)"">業績・株主構成"
        r = New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        m = r.Match(inputdata)
        fncGetCorporateReportUrl = ""

        If m.Success Then
            s = m.Groups("url").Value
            fncGetCorporateReportUrl = s
        Else
        End If

    End Function

    ''' <summary>
    ''' For the whole CorporateReport call the button is disabled and AgentSpeakStop is True; both
    ''' are reset once the call returns.
    ''' </summary>
    Private Sub CorporateReport_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CorporateReport_Button.Click
        AgentSpeakStop = True
        CorporateReport_Button.Enabled = False
        CorporateReport()
        AgentSpeakStop = False
        CorporateReport_Button.Enabled = True
    End Sub
    ''' <summary>
    ''' Builds code,name followed by twelve figures: two for each of 営業CF, 投資CF, 財務CF and 現金等, then
    ''' the 外国, 浮動株, 投信 and 特定株 percentages, 14 fields in all. All eight labels must appear in that
    ''' order for the single regex to match; if any one is missing, every figure becomes "0".
    ''' </summary>
    Private Function fncGetCorporateReport0(ByRef inputdata As String, ByRef meigaracode As String, ByRef meigara As String) As String
        Dim pattern As String
        Dim r As Regex
        Dim m As Match
        Dim eigyoucf, tousicf, zaimucf, genkin, gaikoku, fudoukabu, tousin, tokuteikabu As String
        Dim eigyoucf2, tousicf2, zaimucf2, genkin2 As String
        Dim sp1(100), sp2(100) As String
        Dim spc1, spc2 As Short

        ' Each CF cell is captured up to the next </td>. Each shareholder percentage follows an
        ' escaped &gt; and ends at the first %, so the % sign is not part of the value.
        pattern = "営業CF</th>.*?>(?<eigyoucf>.*?)</td>.*?投資CF</th>.*?>(?<tousicf>.*?)</td>.*?財務CF</th>.*?>(?<zaimucf>.*?)</td>.*?現金等</th>.*?>(?<genkin>.*?)</td>.*?外国&gt;(?<gaikoku>.*?)%.*?浮動株&gt;(?<fudoukabu>.*?)%.*?投信&gt;(?<tousin>.*?)%.*?特定株&gt;(?<tokuteikabu>.*?)%"
        r = New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        m = r.Match(inputdata)

        fncGetCorporateReport0 = ""

        If m.Success Then

            ' The cell goes through token with "(" and element 1 becomes the first figure. Element
            ' 2 is then passed through token with ")" and its element 1 becomes the second figure,
            ' so a cell holding a number and then a parenthesised number gives two fields. sp1 and
            ' sp2 are reused for all four cells.
            token(m.Groups("eigyoucf").Value, "(", sp1, spc1)

            If IsNumeric(sp1(1)) Then
                ' IsNumeric guards CDec. The Decimal result is turned back into text for the
                ' String variable under Option Strict Off. Anything non-numeric, including an
                ' empty element, becomes "0".
                eigyoucf = CDec(sp1(1))
            Else
                eigyoucf = "0"
            End If

            token(sp1(2), ")", sp2, spc2)

            If IsNumeric(sp2(1)) Then
                eigyoucf2 = CDec(sp2(1))
            Else
                eigyoucf2 = "0"
            End If

            token(m.Groups("tousicf").Value, "(", sp1, spc1)

            If IsNumeric(sp1(1)) Then
                tousicf = CDec(sp1(1))
            Else
                tousicf = "0"
            End If

            token(sp1(2), ")", sp2, spc2)
            If IsNumeric(sp2(1)) Then
                tousicf2 = CDec(sp2(1))
            Else
                tousicf2 = "0"
            End If

            token(m.Groups("zaimucf").Value, "(", sp1, spc1)
            If IsNumeric(sp1(1)) Then
                zaimucf = CDec(sp1(1))
            Else
                zaimucf = "0"
            End If

            token(sp1(2), ")", sp2, spc2)
            If IsNumeric(sp2(1)) Then
                zaimucf2 = CDec(sp2(1))
            Else
                zaimucf2 = "0"
            End If
            token(m.Groups("genkin").Value, "(", sp1, spc1)

            If IsNumeric(sp1(1)) Then
                genkin = CDec(sp1(1))
            Else
                genkin = "0"
            End If

            token(sp1(2), ")", sp2, spc2)
            If IsNumeric(sp2(1)) Then
                genkin2 = CDec(sp2(1))
            Else
                genkin2 = "0"
            End If
            ' The percentages need no splitting: the captured text is checked and converted
            ' directly.
            If IsNumeric(m.Groups("gaikoku").Value) Then
                gaikoku = CDec(m.Groups("gaikoku").Value)
            Else
                gaikoku = "0"
            End If

            If IsNumeric(m.Groups("fudoukabu").Value) Then
                fudoukabu = CDec(m.Groups("fudoukabu").Value)
            Else
                fudoukabu = "0"
            End If

            If IsNumeric(m.Groups("tousin").Value) Then
                tousin = CDec(m.Groups("tousin").Value)
            Else
                tousin = "0"
            End If
            If IsNumeric(m.Groups("tokuteikabu").Value) Then
                tokuteikabu = CDec(m.Groups("tokuteikabu").Value)
            Else
                tokuteikabu = "0"
            End If
        Else
            ' A failed match still returns a full 14-field line of zeros headed by code and name,
            ' so this function's output has the same column count in both branches.
            eigyoucf = "0"
            eigyoucf2 = "0"
            tousicf = "0"
            tousicf2 = "0"
            zaimucf = "0"
            zaimucf2 = "0"
            genkin = "0"
            genkin2 = "0"
            gaikoku = "0"
            fudoukabu = "0"
            tousin = "0"
            tokuteikabu = "0"
        End If
        '銘柄コード,銘柄名,営業ＣＦ,投資ＣＦ,財務ＣＦ,現金等,外国,浮動株,投信,特定株
        fncGetCorporateReport0 = meigaracode & "," & meigara & "," & eigyoucf & "," & eigyoucf2 & "," & tousicf & "," & tousicf2 & "," & zaimucf & "," & zaimucf2 & "," & genkin & "," & genkin2 & "," & gaikoku & "," & fudoukabu & "," & tousin & "," & tokuteikabu


    End Function
    ''' <summary>
    ''' Returns code,name,総資産,自己資本,自己資本比率,資本金,利益剰余金,有利子負債, eight fields. The first five come from
    ''' one ordered regex and fall back to "0" together when it fails. 有利子負債 is searched separately
    ''' afterwards, so its absence zeroes only that field.
    ''' </summary>
    Private Function fncGetCorporateReport4(ByRef inputdata As String, ByRef meigaracode As String, ByRef meigara As String) As String
        Dim pattern As String
        Dim r As Regex
        Dim m As Match
        Dim sousisan, jikosihon, jikosihonhiritsu, sihonkin, riekijyouyokin, yurisifusai As String

        ' The </th> right after each label keeps 自己資本 from matching the start of 自己資本比率. The ratio
        ' is cut at %, the other values at </td>.
        pattern = "総資産</th>.*?>(?<sousisan>.*?)</td>.*?自己資本</th>.*?>(?<jikosihon>.*?)</td>.*?自己資本比率</th>.*?>(?<jikosihonhiritsu>.*?)%.*?資本金</th>.*?>(?<sihonkin>.*?)</td>.*?利益剰余金</th>.*?>(?<riekijyouyokin>.*?)</td>"
        r = New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        m = r.Match(inputdata)

        fncGetCorporateReport4 = ""

        If m.Success Then

            If IsNumeric(m.Groups("sousisan").Value) Then
                sousisan = CDec(m.Groups("sousisan").Value)
            Else
                sousisan = "0"
            End If


            If IsNumeric(m.Groups("jikosihon").Value) Then
                jikosihon = CDec(m.Groups("jikosihon").Value)
            Else
                jikosihon = "0"
            End If
            If IsNumeric(m.Groups("jikosihonhiritsu").Value) Then
                jikosihonhiritsu = CDec(m.Groups("jikosihonhiritsu").Value)
            Else
                jikosihonhiritsu = "0"
            End If
            If IsNumeric(m.Groups("sihonkin").Value) Then
                sihonkin = CDec(m.Groups("sihonkin").Value)
            Else
                sihonkin = "0"
            End If
            If IsNumeric(m.Groups("riekijyouyokin").Value) Then
                riekijyouyokin = CDec(m.Groups("riekijyouyokin").Value)
            Else
                riekijyouyokin = "0"
            End If


        Else
            sousisan = "0"
            jikosihon = "0"
            jikosihonhiritsu = "0"
            sihonkin = "0"
            riekijyouyokin = "0"
        End If
        ' Reuses r and m for the second search; nothing from the first match is read after this
        ' point.
        pattern = "有利子負債</th>.*?>(?<yurisifusai>.*?)</td>"
        r = New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        m = r.Match(inputdata)
        If m.Success Then

            If IsNumeric(m.Groups("yurisifusai").Value) Then
                yurisifusai = CDec(m.Groups("yurisifusai").Value)
            Else
                yurisifusai = "0"
            End If
        Else
            yurisifusai = "0"
        End If
        fncGetCorporateReport4 = meigaracode & "," & meigara & "," & sousisan & "," & jikosihon & "," & jikosihonhiritsu & "," & sihonkin & "," & riekijyouyokin & "," & yurisifusai


    End Function
    ''' <summary>
    ''' Scans earnings table rows and keeps only those whose header, after fncchardel with "*", has
    ''' 予 as its 7th character, up to four of them. The first character picks the slot: 会 goes to
    ''' yohoutype and 中 to yohoutyuu; anything else fills realtype first and realmoku after that.
    ''' Returns the code and four groups, each a date plus the five captured cells, in the order
    ''' yohoutype, realtype, realmoku, yohoutyuu: 25 fields.
    ''' </summary>
    Private Function fncGetCorporateReport(ByRef inputdata As String, ByRef meigaracode As String) As String
        Dim pattern As String
        Dim r As Regex
        Dim m As Match

        Dim yyyymm(100), uriagedaka(100), eigyourieki(100), keijyourieki(100), toukirieki(100), hitokaburieki(100) As String
        Dim cnt1, cnt2, yohoutype, yohoutyuu, realmoku, realtype As Integer

        ' Each match starts at a header cell ending with pt2"> and takes the next five cell
        ' values. With lazy quantifiers and Singleline, a row's cells can span line breaks.
        pattern = "pt2"">(?<yyyymm>.*?)</th>.*?>(?<uriagedaka>.*?)</td>.*?>(?<eigyourieki>.*?)</td>.*?>(?<keijyourieki>.*?)</td>.*?>(?<toukirieki>.*?)</td>.*?>(?<hitokaburieki>.*?)</td>"
        r = New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        m = r.Match(inputdata)

        fncGetCorporateReport = ""

        cnt1 = 0
        cnt2 = 0
        ' cnt2 counts every matched row and cnt1 only kept ones. The loop ends after four kept
        ' rows or fifteen matched rows, or when matches run out. Example: kept, skipped, kept,
        ' kept, kept stops at cnt1=4, cnt2=5.
        Do While m.Success
            cnt2 = cnt2 + 1
            If Mid(fncchardel(m.Groups("yyyymm").Value, "*"), 7, 1) = "予" Then
                cnt1 = cnt1 + 1

                If Mid(fncchardel(m.Groups("yyyymm").Value, "*"), 1, 1) = "会" Then
                    yohoutype = cnt1
                ElseIf Mid(fncchardel(m.Groups("yyyymm").Value, "*"), 1, 1) = "中" Then
                    yohoutyuu = cnt1
                Else
                    ' realtype stays 0 until the first such kept row, so that row becomes realtype
                    ' and each later one overwrites realmoku.
                    If realtype = 0 Then
                        realtype = cnt1
                    Else
                        realmoku = cnt1
                    End If
                End If


                ' Characters 2–3 are read as a two-digit year and 5–6 as the month; "20" and day
                ' 01 are added and the result is formatted yyyy/MM/dd. If that is not a valid
                ' date, the row gets "2000/01/01".
                If IsDate("20" & Mid(fncchardel(m.Groups("yyyymm").Value, "*"), 2, 2) & "/" & Mid(fncchardel(m.Groups("yyyymm").Value, "*"), 5, 2) & "/01") Then
                    yyyymm(cnt1) = Format(CDate("20" & Mid(fncchardel(m.Groups("yyyymm").Value, "*"), 2, 2) & "/" & Mid(fncchardel(m.Groups("yyyymm").Value, "*"), 5, 2) & "/01"), "yyyy/MM/dd")
                Else
                    yyyymm(cnt1) = "2000/01/01"
                End If
                ' Values are stored as text after fncchardel with "," and, unlike in the other
                ' report functions, are not checked with IsNumeric.
                uriagedaka(cnt1) = fncchardel(m.Groups("uriagedaka").Value, ",")
                eigyourieki(cnt1) = fncchardel(m.Groups("eigyourieki").Value, ",")
                keijyourieki(cnt1) = fncchardel(m.Groups("keijyourieki").Value, ",")
                toukirieki(cnt1) = fncchardel(m.Groups("toukirieki").Value, ",")
                hitokaburieki(cnt1) = fncchardel(m.Groups("hitokaburieki").Value, ",")
            Else

            End If

            If cnt1 >= 4 Or cnt2 >= 15 Then
                Exit Do
            End If
            m = m.NextMatch()
        Loop

        ' Element 0 of each array is never written, so a slot whose kind never appeared (index
        ' still 0) contributes empty fields, and the column count stays 25.
        fncGetCorporateReport = meigaracode & "," & yyyymm(yohoutype) & "," & uriagedaka(yohoutype) & "," & eigyourieki(yohoutype) & "," & keijyourieki(yohoutype) & "," & toukirieki(yohoutype) & "," & hitokaburieki(yohoutype) & "," & yyyymm(realtype) & "," & uriagedaka(realtype) & "," & eigyourieki(realtype) & "," & keijyourieki(realtype) & "," & toukirieki(realtype) & "," & hitokaburieki(realtype) & "," & yyyymm(realmoku) & "," & uriagedaka(realmoku) & "," & eigyourieki(realmoku) & "," & keijyourieki(realmoku) & "," & toukirieki(realmoku) & "," & hitokaburieki(realmoku) & "," & yyyymm(yohoutyuu) & "," & uriagedaka(yohoutyuu) & "," & eigyourieki(yohoutyuu) & "," & keijyourieki(yohoutyuu) & "," & toukirieki(yohoutyuu) & "," & hitokaburieki(yohoutyuu)


    End Function
    ''' <summary>
    ''' Same selection and output as fncGetCorporateReport, for a page whose row headers end with
    ''' subcate_title"&gt; and whose cells open with td&gt;; keep the two in step when changing the
    ''' slot rules.
    ''' </summary>
    Private Function fncGetCorporateReport11(ByRef inputdata As String, ByRef meigaracode As String) As String
        Dim pattern As String
        Dim r As Regex
        Dim m As Match

        Dim yyyymm(100), uriagedaka(100), eigyourieki(100), keijyourieki(100), toukirieki(100), hitokaburieki(100) As String
        Dim cnt1, cnt2, yohoutype, yohoutyuu, realmoku, realtype As Integer

        ' The leading .*? is lazy, so it does not move the match start; NextMatch resumes after
        ' the previous row's last cell.
        pattern = ".*?subcate_title"">(?<yyyymm>.*?)</th>.*?td>(?<uriagedaka>.*?)</td.*?td>(?<eigyourieki>.*?)</td.*?td>(?<keijyourieki>.*?)</td.*?td>(?<toukirieki>.*?)</td.*?td>(?<hitokaburieki>.*?)</td"
        r = New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        m = r.Match(inputdata)

        fncGetCorporateReport11 = ""

        cnt1 = 0
        cnt2 = 0
        Do While m.Success
            cnt2 = cnt2 + 1
            If Mid(fncchardel(m.Groups("yyyymm").Value, "*"), 7, 1) = "予" Then
                cnt1 = cnt1 + 1

                If Mid(fncchardel(m.Groups("yyyymm").Value, "*"), 1, 1) = "会" Then
                    yohoutype = cnt1
                ElseIf Mid(fncchardel(m.Groups("yyyymm").Value, "*"), 1, 1) = "中" Then
                    yohoutyuu = cnt1
                Else
                    If realtype = 0 Then
                        realtype = cnt1
                    Else
                        realmoku = cnt1
                    End If
                End If


                If IsDate("20" & Mid(fncchardel(m.Groups("yyyymm").Value, "*"), 2, 2) & "/" & Mid(fncchardel(m.Groups("yyyymm").Value, "*"), 5, 2) & "/01") Then
                    yyyymm(cnt1) = Format(CDate("20" & Mid(fncchardel(m.Groups("yyyymm").Value, "*"), 2, 2) & "/" & Mid(fncchardel(m.Groups("yyyymm").Value, "*"), 5, 2) & "/01"), "yyyy/MM/dd")
                Else
                    yyyymm(cnt1) = "2000/01/01"
                End If
                uriagedaka(cnt1) = fncchardel(m.Groups("uriagedaka").Value, ",")
                eigyourieki(cnt1) = fncchardel(m.Groups("eigyourieki").Value, ",")
                keijyourieki(cnt1) = fncchardel(m.Groups("keijyourieki").Value, ",")
                toukirieki(cnt1) = fncchardel(m.Groups("toukirieki").Value, ",")
                hitokaburieki(cnt1) = fncchardel(m.Groups("hitokaburieki").Value, ",")
            Else

            End If

            If cnt1 >= 4 Or cnt2 >= 15 Then
                Exit Do
            End If
            m = m.NextMatch()
        Loop

        fncGetCorporateReport11 = meigaracode & "," & yyyymm(yohoutype) & "," & uriagedaka(yohoutype) & "," & eigyourieki(yohoutype) & "," & keijyourieki(yohoutype) & "," & toukirieki(yohoutype) & "," & hitokaburieki(yohoutype) & "," & yyyymm(realtype) & "," & uriagedaka(realtype) & "," & eigyourieki(realtype) & "," & keijyourieki(realtype) & "," & toukirieki(realtype) & "," & hitokaburieki(realtype) & "," & yyyymm(realmoku) & "," & uriagedaka(realmoku) & "," & eigyourieki(realmoku) & "," & keijyourieki(realmoku) & "," & toukirieki(realmoku) & "," & hitokaburieki(realmoku) & "," & yyyymm(yohoutyuu) & "," & uriagedaka(yohoutyuu) & "," & eigyourieki(yohoutyuu) & "," & keijyourieki(yohoutyuu) & "," & toukirieki(yohoutyuu) & "," & hitokaburieki(yohoutyuu)


    End Function
    ''' <summary>
    ''' Returns code,name and the first href value after the text ＵＲＬ, or an empty third field when
    ''' no such link follows.
    ''' </summary>
    Private Function fncGetCorporateReport2(ByRef inputdata As String, ByRef meigaracode As String, ByRef meigara As String) As String
        Dim pattern As String
        Dim r As Regex
        Dim m As Match
        Dim s As String

        pattern = "ＵＲＬ.*?href=""(?<url>.*?)"""

        r = New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        m = r.Match(inputdata)
        fncGetCorporateReport2 = ""

        If m.Success Then
            s = m.Groups("url").Value
        Else
            s = ""
        End If
        '銘柄コード,銘柄名,URL
        fncGetCorporateReport2 = meigaracode & "," & meigara & "," & s

    End Function
    ''' <summary>
    ''' Variant of fncGetCorporateReport2: after ＵＲＬ it finds date2"&gt; and takes the first
    ''' double-quoted value after that, so the URL can come from any quoted attribute, not only
    ''' href.
    ''' </summary>
    Private Function fncGetCorporateReport12(ByRef inputdata As String, ByRef meigaracode As String, ByRef meigara As String) As String
        Dim pattern As String
        Dim r As Regex
        Dim m As Match
        Dim s As String

        pattern = "ＵＲＬ.*?date2"">.*?""(?<url>.*?)"""

        r = New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        m = r.Match(inputdata)
        fncGetCorporateReport12 = ""

        If m.Success Then
            s = m.Groups("url").Value
        Else
            s = ""
        End If
        '銘柄コード,銘柄名,URL
        fncGetCorporateReport12 = meigaracode & "," & meigara & "," & s

    End Function
End Class
