' Shared state and helpers for a trading program. Public structures and fields hold evaluation
' totals, per-stock records and web position or order listings, and the methods cover mailslot
' messaging, text-encoding detection, rounding, standard deviation, raising a window and Shift_JIS
' URL encoding. Auto-deal records travel as raw mailslotautodealdata bytes:
' MailslotAutoDealSlotOpen creates the receiving slot and keeps its handle in P_hMailslot,
' MailslotAutoDealReadData takes one message at a time from that handle, and
' MailslotAutoDealSendData opens a slot by name on each send. JudgeCode runs six Judge scorers
' over at most the first 1000 bytes, accepts a definite signature first and otherwise picks the
' highest score.
Option Strict Off
Option Explicit On
Module Module1
    '＜　自動売買ログ　＞


    Public Structure mailslotautodealdata
        ''' <summary>
        ''' MailslotAutoDealSendData and MailslotAutoDealReadData both move this structure as raw
        ''' bytes, so the order and types of its fixed-size fields define the message layout.
        ''' Adding, removing or reordering a field changes Marshal.SizeOf and how received bytes map
        ''' onto the fields.
        ''' </summary>
        Dim MsgId As Integer '短縮仮想売買番号(1 - 65535)半角数字 ４
        Dim MultisystemId As Integer '単位建玉識別子　※複数売買の場合にのみ就く　単位建玉の指定（複数設定の時、１～XX）又は「売買計」ボタン（0） １６ 
        Dim DscrCd As Integer '売買区分 ０：新規　１：返済　２：訂正　５１：取消 ４
        Dim OderType As Integer '売買方法コード ０：信用新規　１：信用返済　２：現物売 ３現物買 ４
        Dim DealType As Integer '売買操作 ０：成行　１：指値　２：逆指値（発注不能）３：現在指値（使えない） ４
        Dim MarketCd As Integer '市場コード　 ０：東京 １：大阪 ４
        Dim MgnMaturityCd As Integer '信用期日指定コード　※信用新規返済の時にのみ就く　０：当日　１：翌日 ４
        Dim OrderDayType As Integer '発注期間コード　０：当日中　１：寄付　２：ＦＡＳ　３：引け　１２：来週末　１３：当月末　１４：期間指定（税周）１５：期間指定（月切り） ４
        Dim OrderValue As Integer '発注数量 ４
        Dim OrderPriceId As Integer '発注価格　※指値・現在指値の場合にのみ就く　[指値・現在指値　変更不可]
        Dim ExecCondCd As Integer '執行条件 ０：なし　１：不成　２：ＩＯＣ　３：ＦＯＫ　１３：寄付陽線（前場・後場）１４：寄付陰線（前場・後場）１５：＊終変＊　１６：＊終前＊　１７：＊終後＊　１８：＊終１＊　１９：＊終２＊　２０：前引共通図面用 ４
        Dim MarketOrderKbn As Integer '注文区分　１：市場　２：立会外分売　３：単一銘柄増資（ＰＯ） ４
        Dim AccountCd As Integer '口座コード　０：システムデフォルト設定　１：一般　２：特定 ４
        Dim TickDateTime As Double '時刻 １２
        Dim TickPrice As Single '価格 ４
        Dim CalvaFenNo As Integer ' CalvaFen発注番号（1 - xxxx）半角数字 ４
        Dim EndId As Integer '終端識別子　最終データの終わりにエンド子を入れ使うiTesでは「EndID」ここでは固定で使う　全てＴｈｅ　Ｅｎｄは終端子である事を示す。　４
    End Structure




    ''' <summary>
    ''' Win32 arguments for CreateFile in MailslotAutoDealSendData, which opens an already existing
    ''' mailslot for writing only.
    ''' </summary>
    Private Const GENERIC_WRITE As Integer = &H40000000

    Private Const FILE_SHARE_READ As Short = 1

    Private Const OPEN_EXISTING As Short = 3

    Private Const FILE_ATTRIBUTE_NORMAL As Short = &H80S

    Private Const INVALID_HANDLE_VALUE As Short = -1



    ''' <summary>
    ''' When True, MailslotAutoDealSlotOpen still closes an open slot but creates no new one, and it
    ''' returns False.
    ''' </summary>
    Public MailslotNotOpen As Boolean 'スロットのオープンを禁止する

    ''' <summary>
    ''' Handle of the receiving mailslot, 0 when none is open. It is set by MailslotAutoDealSlotOpen
    ''' and read by MailslotAutoDealReadData, so a read needs a successful open first.
    ''' </summary>
    Public P_hMailslot As Integer


    '売買評価
    Public Structure SystemEvaluation
        Dim Code As Integer '評価銘柄コード
        Dim NewCount As Short '新規の個数
        Dim RepaymentCount As Short '返済の個数
    End Structure

    Public EvaluationCode() As SystemEvaluation
    Public EvaluationCodeCount As Short
    Public EvaluationDayfileno As Integer


    Public Structure EvaluationItem
        ''' <summary>
        ''' VBFixedArray only fixes sizes for VB file I/O and allocates nothing, so these arrays
        ''' stay Nothing until Initialize runs.
        ''' </summary>
        <VBFixedArray(5000)> Dim DealDate() As Date '日付
        <VBFixedArray(5000)> Dim Price() As Decimal '価格
        <VBFixedArray(5000)> Dim Value() As Decimal '株数
        <VBFixedArray(5000)> Dim DealType() As Short
        <VBFixedArray(5000)> Dim AnalysisNo() As Integer '解析No
        <VBFixedArray(5000)> Dim MultiNo() As Integer '複数No

        Public Sub Initialize()
            ' An upper bound of 5000 gives 5001 slots, indexes 0 to 5000. Without Preserve,
            ' calling Initialize again discards the current contents.
            ReDim DealDate(5000)
            ReDim Price(5000)
            ReDim Value(5000)
            ReDim DealType(5000)
            ReDim AnalysisNo(5000)
            ReDim MultiNo(5000)
        End Sub

    End Structure

    Public EvaluationNew() As EvaluationItem
    Public EvaluationRepayment() As EvaluationItem

    '売買評価集計
    Public MaxProperty As Decimal
    Public NowProperty As Decimal
    Public MaxWinTrade As Integer
    Public WinTrade As Integer
    Public MaxDefeatTrade As Integer
    Public DefeatTrade As Integer
    Public TieTrade As Integer
    Public MaxProfit As Decimal
    Public MaxLoss As Decimal
    Public AllProfit As Decimal
    Public AllLoss As Decimal
    Public ApfAllProfit As Decimal
    Public ApfAllLoss As Decimal
    Public MaxDrawDown As Decimal
    Public NowDrawDown As Decimal
    Public MaxFlatDay As Long
    Public StartMaxSisanDate As Date
    Public SaveMaxSisanDate As Date
    Public MaxSisanDate As Date
    Public MaxDrawDownDate As Date
    Public EvaluationStartdate As Date
    Public EvaluationEnddate As Date

    'デバック用関数
    Public StartTimeGetTime(100) As Integer


    ''自己資本比率・ROE分析用構造体
    Public Structure kabufin '財務指標
        Dim meigaracode As Integer
        Dim hakkouzumikabusikisu As Single '発行済株式数（当期末時点）（株）
        Dim hitokabuhaitou As Single '１株配当（円）
        Dim hitokaburieki As Single '１株当り利益(EPS)（円）
        Dim hitokabukabunusisihon As Single '１株当り純資産(BPS)（円）
        Dim kabunusisihonhiritsu As Single '自己資本比率（％）
        Dim kabunusisihonriekiritsu As Single '自己資本当期利益率（ROE）（％）
        Dim sousisanriekiritsu As Single '総資産当期利益率（ROA）（％）
        Dim kessanzuki As Single '決算月（当期末）（月）
        Dim tanikabu As Single '単位株（株）
    End Structure
    Public meigarafin() As kabufin

    Public Structure kabufin1 '財務指標1
        Dim meigarafincount As Short
        Dim yobi0 As Short
        Dim yobi1 As Single
        Dim yobi2 As Single
        Dim yobi3 As Single
        Dim yobi4 As Single
        Dim yobi5 As Single
        Dim yobi6 As Single
        Dim yobi7 As Single
        Dim yobi8 As Single
        Dim yobi9 As Single
    End Structure
    Public meigarafin1 As kabufin1

    Public Structure kabusys
        Dim meigaracode As Integer 'コード
        Dim meigaraid As Short 'id
        Dim jyoujyoucode As Short '上場コード
        Dim jyoujyousyubetucode As Short '上場種別コード
        Dim gyousyucode As Short '業種コード
        Dim meigararank As Short '時価総額順位
        ''' <summary>
        ''' VBFixedString keeps this field at 16 characters when the structure goes through VB file
        ''' functions such as FileGet and FilePut, so every record has the same length.
        ''' </summary>
        <VBFixedString(16)> Dim meigara As String '会社名
        Dim delete As Boolean
        ' 会社名設定
        <VBFixedString(16)> Dim yobi As String
    End Structure
    Public system_Renamed() As kabusys

    Public Structure kabusys1
        Dim meigaracode As Integer 'コード
        Dim meigaraid As Short 'id
        Dim firstfile As Short
        Dim currentfile As Short
        Dim currentrecode As Short
        Dim sinyoufirstfile As Short
        Dim sinyoucurrentfile As Short
        Dim limitday As Date
        Dim version As Short
        <VBFixedString(8)> Dim limitday2 As String
        <VBFixedString(14)> Dim yobi As String
    End Structure
    Public system1 As kabusys1
    Public apppath As String



    Public EvaluationPath As String
    Public EvaluationOldDataPath As String
    Public EvaluationCurrentOldDataPath As String


    Public TradeSimulationMode As Integer

    '検証期間格納
    Public SaveDateTimePicker1, SaveDateTimePicker2 As Date


    ''' <summary>
    ''' Created once for the module, so every request handed this container shares its cookies for
    ''' the life of the process.
    ''' </summary>
    Public Cookie As New System.Net.CookieContainer


    Public ObjWebResponse As String 'レスポンス内容格納用

    Public lpszHelp As String

    '概要
    '指定した桁を四捨五入する

    '引数
    'data:検証したい値
    'index:何番目を四捨五入するか設定
    Public Function fncFourdownFiveup(ByRef data As Decimal, ByRef Index As Short) As Decimal
        ' Rounds half away from zero at the Index-th decimal digit and leaves Index - 1 decimals.
        ' It shifts the value left by Index digits, adds 5, drops a digit with * 0.1 and Fix, then
        ' shifts back. Example: data 1.25 with Index 2 gives 125 + 5 = 130, * 0.1 = 13, then 13 *
        ' 0.1 = 1.3. Data 12.34 with Index 1 gives 12. The powers of 10 are Double, so the
        ' arithmetic runs in Double before it lands in the Decimal result.
        fncFourdownFiveup = data
        If fncFourdownFiveup < 0 Then
            fncFourdownFiveup = fncFourdownFiveup * -1
            ' Negative values are rounded on their magnitude and then get their sign back. So
            ' -1.25 with Index 2 gives -1.3, where Fix on the signed value would give -1.2.
            fncFourdownFiveup = Fix((fncFourdownFiveup * 10 ^ (Index) + 5) * 0.1) * 10 ^ (-(Index - 1))
            fncFourdownFiveup = fncFourdownFiveup * -1
        Else
            fncFourdownFiveup = Fix((fncFourdownFiveup * 10 ^ (Index) + 5) * 0.1) * 10 ^ (-(Index - 1))
        End If

    End Function

    '概要
    '標準偏差を算出する

    '引数
    'ProfitLoss:利益,損失が格納されている文字列
    'ProfitLossCount:ProfitLossに格納されているデータ数
    'Average:平均値
    Public Function fncStandardDeviation(ByRef ProfitLoss() As String, ByRef ProfitLossCount As Integer, ByRef Average As Decimal) As Decimal
        Dim i As Integer


        ' Population standard deviation around the Average the caller passes in. It sums squared
        ' differences over elements 1 to ProfitLossCount, skipping index 0, and divides by the
        ' count, not count - 1. Each string goes through CDbl, so text that is not a number
        ' throws. Example: "1" and "3" with Average 2 give (1 + 1) / 2 = 1, and the square root is
        ' 1.
        fncStandardDeviation = 0
        For i = 1 To ProfitLossCount
            fncStandardDeviation = fncStandardDeviation + (CDbl(ProfitLoss(i)) - Average) ^ 2
        Next
        ' A ProfitLossCount of 0 makes this Decimal division throw.
        fncStandardDeviation = System.Math.Sqrt(fncStandardDeviation / ProfitLossCount)

    End Function

    ''' <summary>
    ''' Brings the window to the top of the z-order without leaving it always on top. It is made
    ''' topmost, pending messages are processed, and then the topmost flag is removed. SWP_NOMOVE
    ''' and SWP_NOSIZE make SetWindowPos ignore the zero coordinates and size.
    ''' </summary>
    Public Sub subSetWindowPos(ByRef hWnd As Integer)
        Dim lRet As Integer
        lRet = SetWindowPos(hWnd, Module1.HWND_TOPMOST, 0, 0, 0, 0, Module1.SWP_NOMOVE Or Module1.SWP_NOSIZE)
        System.Windows.Forms.Application.DoEvents()
        lRet = SetWindowPos(hWnd, Module1.HWND_NOTOPMOST, 0, 0, 0, 0, Module1.SWP_NOMOVE Or Module1.SWP_NOSIZE)

    End Sub

#Region "Win32宣言"
    Public Const HWND_TOPMOST As Short = -1
    Public Const HWND_NOTOPMOST As Short = -2
    Public Const SWP_NOMOVE As Short = &H2S
    Public Const SWP_NOSIZE As Short = &H1S



#End Region

    ''' <summary>
    ''' Guesses the encoding of a byte array and returns its name. Each scorer is called with
    ''' fixFlag True, so a definite signature found by JudgeJIS, JudgeUNI or JudgeUTF8 comes back as
    ''' JUDGEFIX. JudgeUTF7, JudgeSJIS and JudgeEUC have no such early return.
    ''' </summary>
    Public Function JudgeCode(ByRef bytCode() As Byte) As String
        'ESC$@ = JIS
        '全角文字の２バイト目、$B = JIS
        '半角カナ = 0x0E
        '「ー」はUNICODEにしたとき0x83E9
        Dim l, lSJIS, lJIS, lEUC, lUNI, lUTF8, lUTF7 As Long
        Dim s As String
        s = "Shift_JIS"
        ' The order of these checks matters. A later scorer runs only when every earlier one fell
        ' short of JUDGEFIX, and its score is kept for the comparison below.
        lJIS = JudgeJIS(bytCode, True)
        If lJIS >= 9999 Then
            s = "ISO-2022-JP"
        Else
            lUNI = JudgeUNI(bytCode, True)
            If lUNI >= 9999 Then
                s = "UNICODE"
            Else
                lUTF8 = JudgeUTF8(bytCode, True)
                If lUTF8 >= 9999 Then
                    s = "UTF-8"
                Else
                    lUTF7 = JudgeUTF7(bytCode, True)
                    If lUTF7 >= 9999 Then
                        s = "UTF-7"
                    Else
                        lSJIS = JudgeSJIS(bytCode, True)
                        If lSJIS >= 9999 Then
                            s = "Shift_JIS"
                        Else
                            lEUC = JudgeEUC(bytCode, True)
                            If lEUC >= 9999 Then
                                s = "EUC-JP"
                            Else
                                ' No signature was found, so the six scores are compared. The
                                ' first encoding that scores at least as high as every other wins,
                                ' which settles ties in the order Shift_JIS, UNICODE, ISO-2022-JP,
                                ' UTF-7, UTF-8, EUC-JP. For pure ASCII with no +, every scorer
                                ' except JudgeUNI gives 50, so JudgeUNI's score decides that case.
                                Trace.WriteLine("--------")
                                If _
                                    lSJIS >= lSJIS And _
                                    lSJIS >= lUNI And _
                                    lSJIS >= lJIS And _
                                    lSJIS >= lUTF7 And _
                                    lSJIS >= lUTF8 And _
                                    lSJIS >= lEUC Then
                                    s = "Shift_JIS"
                                ElseIf _
                                    lUNI >= lSJIS And _
                                    lUNI >= lUNI And _
                                    lUNI >= lJIS And _
                                    lUNI >= lUTF7 And _
                                    lUNI >= lUTF8 And _
                                    lUNI >= lEUC Then
                                    s = "UNICODE"
                                ElseIf _
                                    lJIS >= lSJIS And _
                                    lJIS >= lUNI And _
                                    lJIS >= lJIS And _
                                    lJIS >= lUTF7 And _
                                    lJIS >= lUTF8 And _
                                    lJIS >= lEUC Then
                                    s = "ISO-2022-JP"
                                ElseIf _
                                    lUTF7 >= lSJIS And _
                                    lUTF7 >= lUNI And _
                                    lUTF7 >= lJIS And _
                                    lUTF7 >= lUTF7 And _
                                    lUTF7 >= lUTF8 And _
                                    lUTF7 >= lEUC Then
                                    s = "UTF-7"
                                ElseIf _
                                    lUTF8 >= lSJIS And _
                                    lUTF8 >= lUNI And _
                                    lUTF8 >= lJIS And _
                                    lUTF8 >= lUTF7 And _
                                    lUTF8 >= lUTF8 And _
                                    lUTF8 >= lEUC Then
                                    s = "UTF-8"
                                ElseIf _
                                    lEUC >= lSJIS And _
                                    lEUC >= lUNI And _
                                    lEUC >= lJIS And _
                                    lEUC >= lUTF7 And _
                                    lEUC >= lUTF8 And _
                                    lEUC >= lEUC Then
                                    s = "EUC-JP"
                                Else
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        JudgeCode = s
    End Function
#Region "shift-jisかどうか判断をする"

    ''' <summary>
    ''' Scores the bytes as Shift_JIS. A lead byte in 0x81–0x9F or 0xE0–0xEF followed by a trail
    ''' byte in 0x40–0x7E or 0x80–0xFC counts as one double-byte character worth 4 points.
    ''' Half-width katakana, printable ASCII and control bytes add 1 each. Any other byte, and a
    ''' lead byte with no valid trail, adds nothing and lowers the score.
    ''' </summary>
    Public Function JudgeSJIS(ByRef bytCode() As Byte, Optional ByVal fixFlag As Boolean = False) As Integer
        Dim i, lSJIS As Long
        Dim lword As Long
        Dim last As Long
        last = 999
        ' Only indexes 0 to 999 are scanned, or up to the end of a shorter array. Lookahead reads
        ' can go past last, but the checks against UBound keep them inside the array.
        If last > UBound(bytCode) Then last = UBound(bytCode)
        For i = 0 To last
            If (bytCode(i) >= &H81 And bytCode(i) <= &H9F) Or (bytCode(i) >= &HE0 And bytCode(i) <= &HEF) Then
                If Not (i > UBound(bytCode) - 1) Then
                    If (bytCode(i + 1) >= &H40 And bytCode(i + 1) <= &H7E) Or (bytCode(i + 1) >= &H80 And bytCode(i + 1) <= &HFC) Then
                        lword += 2 * Multi_ByteWeight
                        ' Skipping the trail byte here, on top of the loop's own step, stops it
                        ' from being scored again as a single byte.
                        i += 1
                    End If
                End If
            ElseIf bytCode(i) >= &HA1 And bytCode(i) <= &HDF Then
                '半角カナ
                lword += SingleByteWeight
            ElseIf bytCode(i) >= 32 And bytCode(i) <= 126 Then
                '英数文字
                lword += SingleByteWeight
            ElseIf (bytCode(i) >= 0 And bytCode(i) <= 31) Or bytCode(i) = 127 Then
                'エスケープ文字
                lword += SingleByteWeight
            End If
        Next
        ' The score is points earned against a maximum of 2 per byte, scaled to 100. Example: 1000
        ' bytes of valid pairs give 2000 * 100 / 2000 = 100, and all single-byte text gives 50.
        JudgeSJIS = (lword * 100) / ((last + 1) * Multi_ByteWeight)
    End Function
#End Region
    ''' <summary>
    ''' States of the JudgeJIS scan, switched by escape sequences. ctrl is the starting state and is
    ''' scored like the single-byte states.
    ''' </summary>
    Public Enum JISMODE
        ctrl
        asci
        roma
        kana
        kanO
        kanN
        kanH
    End Enum
#Region "JISかどうか判断をする"

    ''' <summary>
    ''' Scores the bytes as ISO-2022-JP by tracking the character set that escape sequences select.
    ''' Each recognised three-byte escape earns 6. In the kana state, bytes 0x21–0x5F earn 1. In the
    ''' three kanji states, a pair of bytes in 0x21–0x7E earns 4. In the other states, printable and
    ''' control bytes earn 1.
    ''' </summary>
    Public Function JudgeJIS(ByRef bytCode() As Byte, Optional ByVal fixFlag As Boolean = False) As Integer
        Dim i, lJIS As Long
        Dim mode As JISMODE
        Dim lword As Long
        Dim last As Long
        last = 999
        If last > UBound(bytCode) Then last = UBound(bytCode)
        For i = 0 To last
            ' An ESC that is not followed by one of the listed sequences earns nothing and leaves
            ' the mode as it was. The bytes after it are then scored in that mode.
            If (bytCode(i) = &H1B) Then
                If (Not (i > UBound(bytCode) - 2)) Then
                    ' With fixFlag set, an ESC byte followed by 0x28 or 0x24 and a known final
                    ' byte, with at least two bytes after the ESC, returns JUDGEFIX at once.
                    If (bytCode(i + 1) = &H28) And (bytCode(i + 2) = &H42) Then
                        mode = JISMODE.asci
                        lword += 3 * Multi_ByteWeight
                        i += 2
                        If Not fixFlag Then
                        Else
                            Return JUDGEFIX
                        End If
                    ElseIf (bytCode(i + 1) = &H28) And (bytCode(i + 2) = &H4A) Then
                        mode = JISMODE.roma
                        lword += 3 * Multi_ByteWeight
                        i += 2
                        If Not fixFlag Then
                        Else
                            Return JUDGEFIX
                        End If
                    ElseIf (bytCode(i + 1) = &H28) And (bytCode(i + 2) = &H49) Then
                        mode = JISMODE.kana
                        lword += 3 * Multi_ByteWeight
                        i += 2
                        If Not fixFlag Then
                        Else
                            Return JUDGEFIX
                        End If
                    ElseIf (bytCode(i + 1) = &H24) And (bytCode(i + 2) = &H40) Then
                        mode = JISMODE.kanO
                        lword += 3 * Multi_ByteWeight
                        i += 2
                        If Not fixFlag Then
                        Else
                            Return JUDGEFIX
                        End If
                    ElseIf (bytCode(i + 1) = &H24) And (bytCode(i + 2) = &H42) Then
                        mode = JISMODE.kanN
                        lword += 3 * Multi_ByteWeight
                        i += 2
                        If Not fixFlag Then
                        Else
                            Return JUDGEFIX
                        End If
                    ElseIf (bytCode(i + 1) = &H24) And (bytCode(i + 2) = &H44) Then
                        mode = JISMODE.kanH
                        lword += 3 * Multi_ByteWeight
                        i += 2
                        If Not fixFlag Then
                        Else
                            Return JUDGEFIX
                        End If
                    End If
                End If
            Else
                Select Case mode
                    Case JISMODE.ctrl, JISMODE.asci, JISMODE.roma
                        If (bytCode(i) >= 0 And bytCode(i) <= 31) Or bytCode(i) = 127 Then
                            'エスケープ文字
                            lword += SingleByteWeight
                        End If
                        If bytCode(i) >= 32 And bytCode(i) <= 126 Then
                            '英数文字
                            lword += SingleByteWeight
                        End If
                    Case JISMODE.kana
                        If bytCode(i) >= &H21 And bytCode(i) <= &H5F Then
                            '半角カナ
                            lword += SingleByteWeight
                        End If
                    Case JISMODE.kanO, JISMODE.kanN, JISMODE.kanH
                        If (i <= UBound(bytCode) - 1) Then
                            If (bytCode(i) >= &H21 And bytCode(i) <= &H7E) And (bytCode(i + 1) >= &H21 And bytCode(i + 1) <= &H7E) Then
                                '漢字
                                lword += 2 * Multi_ByteWeight
                                i += 1
                            End If
                        End If
                End Select
            End If
        Next
        JudgeJIS = (lword * 100) / ((last + 1) * Multi_ByteWeight)
    End Function
#End Region

#Region "EUCかどうか判断をする"
    ''' <summary>
    ''' Scores the bytes as EUC-JP. 0x8E followed by a kana byte 0xA1–0xDF earns 4. 0x8F followed by
    ''' two bytes in 0xA1–0xFE earns 6. A pair in 0xA1–0xFE earns 4, and printable or control ASCII
    ''' earns 1. When the bytes after an opening byte do not fit, that byte earns nothing and the
    ''' next byte is checked on its own.
    ''' </summary>
    Public Function JudgeEUC(ByRef bytCode() As Byte, Optional ByVal fixFlag As Boolean = False) As Integer
        Dim i, lEUC As Long
        Dim lword As Long
        Dim last As Long

        last = 999
        If last > UBound(bytCode) Then last = UBound(bytCode)
        For i = 0 To last
            If bytCode(i) = &H8E Then
                '半角カナ
                If (Not (i > UBound(bytCode) - 1)) Then
                    If bytCode(i + 1) >= &HA1 And bytCode(i + 1) <= &HDF Then
                        lword += 2 * Multi_ByteWeight
                        i += 1
                    End If
                End If
            ElseIf (bytCode(i) = &H8F) Then
                If (Not (i > UBound(bytCode) - 2)) Then
                    If (bytCode(i + 1) >= &HA1 And bytCode(i + 1) <= &HFE) And (bytCode(i + 2) >= &HA1 And bytCode(i + 2) <= &HFE) Then
                        'JIS X 0212-1990
                        lword += 3 * Multi_ByteWeight
                        i += 2
                    End If
                End If
            ElseIf bytCode(i) >= &HA1 And bytCode(i) <= &HFE Then
                If (Not (i > UBound(bytCode) - 1)) Then
                    If bytCode(i + 1) >= &HA1 And bytCode(i + 1) <= &HFE Then
                        'JIS X 0208-1997
                        lword += 2 * Multi_ByteWeight
                        i += 1
                    End If
                End If
            ElseIf bytCode(i) >= 32 And bytCode(i) <= 126 Then
                '英数文字
                lword += SingleByteWeight
            ElseIf (bytCode(i) >= 0 And bytCode(i) <= 31) Or _
                    bytCode(i) = 127 Then
                'エスケープ文字
                lword += SingleByteWeight
            End If
        Next
        JudgeEUC = (lword * 100) / ((last + 1) * Multi_ByteWeight)
    End Function
#End Region
#Region "UNICODEかどうか判断をする"

    '漢字,英字の判断
    Public Function JudgeUNI(ByRef bytCode() As Byte, Optional ByVal fixFlag As Boolean = False) As Integer
        ' Treats the bytes as little-endian UTF-16, two at a time, and judges each unit only by
        ' its second byte. Accepted ranges earn 4 per unit. A second byte in any rejected range
        ' sets the score to 0 and ends the scan, so one such unit makes the whole result 0.
        ' Example: 41 00 42 00 gives 8 * 100 / (4 * 2) = 100.
        Dim i, lUni As Long
        Dim lword As Long
        Dim last As Long
        last = 999
        If last > UBound(bytCode) Then last = UBound(bytCode)
        For i = 0 To last
            If fixFlag Then
                ' With fixFlag set, the bytes FF FE (the UTF-16 little-endian byte order mark) at
                ' any even offset, not only at the start, return JUDGEFIX at once.
                If (bytCode(i) = &HFF) Then
                    If (Not (i > UBound(bytCode) - 1)) Then
                        If (bytCode(i + 1) = &HFE) Then
                            Return JUDGEFIX
                        End If
                    End If
                End If
            End If

            '0 - 255
            If (Not (i > UBound(bytCode) - 1)) Then
                If bytCode(i + 1) = &H0 Then
                    'ユニバーサル文字 0 - 255
                    lword += 2 * Multi_ByteWeight
                ElseIf bytCode(i + 1) >= &H1 And bytCode(i + 1) <= &H33 Then
                    lword += 2 * Multi_ByteWeight
                ElseIf bytCode(i + 1) >= &H34 And bytCode(i + 1) <= &H4D Then
                    lword = 0
                    Exit For
                ElseIf bytCode(i + 1) >= &H4E And bytCode(i + 1) <= &H9F Then
                    lword += 2 * Multi_ByteWeight
                ElseIf bytCode(i + 1) >= &HA0 And bytCode(i + 1) <= &HAB Then
                    lword = 0
                    Exit For
                ElseIf bytCode(i + 1) >= &HAC And bytCode(i + 1) <= &HD7 Then
                    lword = 0
                    Exit For
                ElseIf bytCode(i + 1) >= &HD8 And bytCode(i + 1) <= &HDF Then
                    lword += 2 * Multi_ByteWeight
                ElseIf bytCode(i + 1) >= &HE0 And bytCode(i + 1) <= &HF7 Then
                    lword = 0
                    Exit For
                ElseIf bytCode(i + 1) >= &HF8 And bytCode(i + 1) <= &HFF Then
                    lword += 2 * Multi_ByteWeight
                End If
                ' Together with the loop's own step, this moves on to the next two-byte unit. A
                ' final unpaired byte earns nothing but still counts in the divisor.
                i += 1
            End If
        Next
        JudgeUNI = (lword * 100) / ((last + 1) * Multi_ByteWeight)
    End Function
#End Region
    ''' <summary>
    ''' Scores the bytes as UTF-7. Outside a shifted run, printable and control bytes earn 1. A +
    ''' opens a run of base64 characters and a - closes it. +- alone earns 4. A run of at least
    ''' three base64 characters earns 2 per byte, counting the + and the -, but only when the bits
    ''' left after its last character are zero. A run ended by a non-base64 byte, or never closed,
    ''' earns nothing for any of its bytes.
    ''' </summary>
    Public Function JudgeUTF7(ByRef bytCode() As Byte, Optional ByVal fixFlag As Boolean = False) As Integer
        Dim i, lword, lcount As Long
        Dim b64 As String
        b64 = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/"
        Dim k As Boolean
        Dim last As Long
        last = 999
        If last > UBound(bytCode) Then last = UBound(bytCode)
        lcount = 0
        Dim len1, mod1, bin1 As Long
        For i = 0 To last
            If (bytCode(i) = &H2B) And Not k Then
                lcount = 1
                k = True
            ElseIf (bytCode(i) = &H2D) Then
                If lcount <= 0 Then
                    lcount += 1
                    lword += lcount * 1
                ElseIf lcount = 1 Then
                    lcount += 1
                    lword += lcount * 2
                ElseIf (lcount >= 4) And (mod1 < 6) And ((InStr(b64, Chr(bytCode(i - 1)), CompareMethod.Binary) - 1) And bin1) = 0 Then
                    lcount += 1
                    lword += lcount * 2
                End If
                lcount = 0
                k = False
            Else
                If k Then
                    If InStr(b64, Chr(bytCode(i)), CompareMethod.Binary) > 0 Then
                        ' mod1 is the number of bits left over after lcount characters (lcount * 6
                        ' mod 8), and bin1 masks those low bits. Both are taken before lcount
                        ' advances, so at the first character after + they describe one
                        ' character's 6 bits.
                        len1 = Int(lcount * 6 / 8)
                        mod1 = lcount * 6 - len1 * 8
                        bin1 = 2 ^ mod1 - 1
                        lcount += 1
                    Else
                        lcount = 0
                        k = False
                    End If
                Else
                    If bytCode(i) >= &H20 And bytCode(i) <= &H7E Then
                        lword += SingleByteWeight
                    ElseIf (bytCode(i) >= 0 And bytCode(i) <= 31) Or _
                    bytCode(i) = &H7F Then
                        lword += SingleByteWeight
                    End If
                End If
            End If
        Next
        JudgeUTF7 = (lword * 100) / ((last + 1) * Multi_ByteWeight)
    End Function


    ''' <summary>
    ''' Scores the bytes as UTF-8. A lead byte followed by 1 to 5 continuation bytes in 0x80–0xBF
    ''' earns 4 points per byte of the sequence, twice the rate Shift_JIS or EUC pairs earn, so
    ''' valid multi-byte text leans strongly toward UTF-8. Printable and control ASCII earn 1 each.
    ''' A byte that does not start a complete sequence earns nothing.
    ''' </summary>
    Public Function JudgeUTF8(ByRef bytCode() As Byte, Optional ByVal fixFlag As Boolean = False) As Integer
        Dim i, lword, lUtf8 As Long
        Dim last As Long

        last = 999
        If last > UBound(bytCode) Then last = UBound(bytCode)
        For i = 0 To last
            ' With fixFlag set, EF BB BF (the UTF-8 byte order mark) at any offset the scan lands
            ' on returns JUDGEFIX at once.
            If fixFlag Then
                If (bytCode(i) = &HEF) Then
                    If (Not (i > UBound(bytCode) - 2)) Then
                        If (bytCode(i + 1) = &HBB) And (bytCode(i + 2) = &HBF) Then
                            Return JUDGEFIX
                        End If
                    End If
                End If
            End If
            ' The masks are tested from the longest form down, because a byte matching 0xFC also
            ' matches 0xF8, 0xF0, 0xE0 and 0xC0.
            If (bytCode(i) And &HFC) = &HFC Then
                If (Not (i > UBound(bytCode) - 5)) Then
                    If (bytCode(i + 1) >= &H80 And bytCode(i + 1) <= &HBF) And (bytCode(i + 2) >= &H80 And bytCode(i + 2) <= &HBF) And (bytCode(i + 3) >= &H80 And bytCode(i + 3) <= &HBF) And (bytCode(i + 4) >= &H80 And bytCode(i + 4) <= &HBF) And (bytCode(i + 5) >= &H80 And bytCode(i + 5) <= &HBF) Then
                        lword += 12 * Multi_ByteWeight
                        i += 5
                    End If
                End If
            ElseIf ((bytCode(i) And &HF8) = &HF8) Then
                If (Not (i > UBound(bytCode) - 4)) Then
                    If (bytCode(i + 1) >= &H80 And bytCode(i + 1) <= &HBF) And (bytCode(i + 2) >= &H80 And bytCode(i + 2) <= &HBF) And (bytCode(i + 3) >= &H80 And bytCode(i + 3) <= &HBF) And (bytCode(i + 4) >= &H80 And bytCode(i + 4) <= &HBF) Then
                        lword += 10 * Multi_ByteWeight
                        i += 4
                    End If
                End If
            ElseIf (bytCode(i) And &HF0) = &HF0 Then
                If (Not (i > UBound(bytCode) - 3)) Then
                    If (bytCode(i + 1) >= &H80 And bytCode(i + 1) <= &HBF) And (bytCode(i + 2) >= &H80 And bytCode(i + 2) <= &HBF) And (bytCode(i + 3) >= &H80 And bytCode(i + 3) <= &HBF) Then
                        lword += 8 * Multi_ByteWeight
                        i += 3
                    End If
                End If
            ElseIf (bytCode(i) And &HE0) = &HE0 Then
                If (Not (i > UBound(bytCode) - 2)) Then
                    If (bytCode(i + 1) >= &H80 And bytCode(i + 1) <= &HBF) And (bytCode(i + 2) >= &H80 And bytCode(i + 2) <= &HBF) Then
                        ' Example: E3 81 82 matches the three-byte form and earns 12. As the whole
                        ' input it scores 12 * 100 / (3 * 2) = 200.
                        lword += 6 * Multi_ByteWeight
                        i += 2
                    End If
                End If
            ElseIf (bytCode(i) And &HC0) = &HC0 Then
                If (Not (i > UBound(bytCode) - 1)) Then
                    If bytCode(i + 1) >= &H80 And bytCode(i + 1) <= &HBF Then
                        lword += 4 * Multi_ByteWeight
                        i += 1
                    End If
                End If
            ElseIf bytCode(i) >= &H20 And bytCode(i) <= &H7E Then
                lword += SingleByteWeight
            ElseIf (bytCode(i) >= &H0 And bytCode(i) <= &H1F) Or _
                bytCode(i) = &H7F Then
                lword += SingleByteWeight
            End If
        Next
        JudgeUTF8 = (lword * 100) / ((last + 1) * Multi_ByteWeight)
    End Function

    Public Const JUDGEFIX As Short = 9999
    Public Const JUDGESIZEMAX As Short = 1000
    Public Const SingleByteWeight As Short = 1
    Public Const Multi_ByteWeight As Short = 2

    ''' <summary>
    ''' Percent-encodes the string from its Shift_JIS bytes, so each non-ASCII character becomes %XX
    ''' pairs of its Shift_JIS bytes, and spaces become +, as HttpUtility.UrlEncode does.
    ''' </summary>
    Function UrlEncode(ByRef strSource As String) As String
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("SHIFT-JIS")
        UrlEncode = Web.HttpUtility.UrlEncode(strSource, enc)
    End Function

    ''' <summary>
    ''' Creates the receiving mailslot and returns True only when a new slot was made. Any slot
    ''' already open is closed first. If that close fails, the handle stays nonzero, creation is
    ''' skipped and the result is False.
    ''' </summary>
    Public Function MailslotAutoDealSlotOpen(ByRef szMailslot As String) As Boolean
        Dim lRet As Integer
        MailslotAutoDealSlotOpen = False
        If P_hMailslot <> 0 Then
            lRet = CloseHandle(P_hMailslot)
            If lRet = 0 Then
            Else
                P_hMailslot = 0
            End If
        End If
        If Not MailslotNotOpen Then
            If P_hMailslot = 0 Then
                ' A maximum message size of 0 accepts messages of any size. A read timeout of 0
                ' makes reads return at once when nothing is waiting. A failed create returns -1,
                ' which is stored as 0 so later calls see no open slot.
                P_hMailslot = CreateMailslot(szMailslot, 0, 0, 0)
                If P_hMailslot = -1 Then
                    P_hMailslot = 0
                Else
                    MailslotAutoDealSlotOpen = True
                End If
            Else
            End If
        Else
        End If
    End Function

    ''' <summary>
    ''' The handle is reset to 0 only when CloseHandle succeeds. After a failed close, the next
    ''' MailslotAutoDealSlotOpen tries to close it again.
    ''' </summary>
    Public Sub MailslotAutoDealSlotClose()
        Dim lRet As Integer
        If P_hMailslot <> 0 Then
            lRet = CloseHandle(P_hMailslot)
            If lRet = 0 Then
            Else
                P_hMailslot = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends one record, opening the target slot on each call and writing nSize bytes from the
    ''' start of autodealdata. Result codes: 0 means sent and closed, 1 means the open failed, 2
    ''' means the write failed, and 3 means the close failed. A 3 replaces an earlier 2.
    ''' </summary>
    Public Function MailslotAutoDealSendData(ByRef szMailslot As String, ByRef autodealdata As mailslotautodealdata, ByRef nSize As Integer) As Byte
        Dim hFile, lRet, lBytesWritten As Integer
        MailslotAutoDealSendData = 0
        hFile = CreateFile(szMailslot, GENERIC_WRITE, FILE_SHARE_READ, 0, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, -1)
        If hFile = INVALID_HANDLE_VALUE Then
            MailslotAutoDealSendData = 1
        Else
            lRet = WriteFile(hFile, autodealdata, nSize, lBytesWritten, 0)
            If lRet = 0 Then
                MailslotAutoDealSendData = 2
            Else
            End If
            lRet = CloseHandle(hFile)
            If lRet = 0 Then
                MailslotAutoDealSendData = 3
            Else
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads the next waiting message into autodealdata. When the slot query fails or nothing is
    ''' waiting, it returns -1 with nSize 0. After a good read, it returns the number of messages
    ''' still waiting and the bytes read. After a failed read, it returns the waiting count with
    ''' nSize 0.
    ''' </summary>
    Public Function MailslotAutoDealReadData(ByRef autodealdata As mailslotautodealdata, ByRef nSize As Integer) As Integer
        Dim lRet, lNextSize, lMessageCount, lBytesRead As Integer
        lRet = GetMailslotInfo(P_hMailslot, 0, lNextSize, lMessageCount, 0)
        If lRet = 0 Or lMessageCount = 0 Then
            MailslotAutoDealReadData = -1
            nSize = 0
        Else
            ' A message that fits the structure is read straight into it. A larger message must be
            ' read whole, since a mailslot read into a smaller buffer fails, so it goes into a
            ' byte buffer and only its leading bytes are copied onto the structure.
            If lNextSize <= System.Runtime.InteropServices.Marshal.SizeOf(GetType(mailslotautodealdata)) Then
                lRet = ReadFile(P_hMailslot, autodealdata, lNextSize, lBytesRead, 0)
            Else
                Dim bytBuffer(lNextSize - 1) As Byte
                lRet = ReadFileBytes(P_hMailslot, bytBuffer, lNextSize, lBytesRead, 0)
                If lRet <> 0 Then
                    ' Pinning keeps the buffer's address fixed while PtrToStructure copies from
                    ' it. Finally releases the pin even if the copy throws.
                    Dim hBuffer As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.Alloc(bytBuffer, System.Runtime.InteropServices.GCHandleType.Pinned)
                    Try
                        autodealdata = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(hBuffer.AddrOfPinnedObject(), GetType(mailslotautodealdata)), mailslotautodealdata)
                    Finally
                        hBuffer.Free()
                    End Try
                End If
            End If
            If lRet <> 0 Then
                MailslotAutoDealReadData = lMessageCount - 1
                nSize = lBytesRead
            Else
                MailslotAutoDealReadData = lMessageCount
                nSize = 0
            End If
        End If
    End Function

    Public Structure positionlisttype
        Dim https As String
        Dim tradeType As String
        Dim meigara As String
        Dim meigaracode As String
        Dim positionValue As String
        Dim waitValue As String
        Dim getyyyymmdd As String
        Dim MaturityCd As String
        Dim nowPrice As String
        Dim getPrice As String
        Dim Profit As String
        Dim Profitrate As String
    End Structure
    Public Structure positionrepaytype
        Dim Orderday As String
        Dim limitday As String
        Dim MgnMaturityCd As String
        Dim quotValue As String
    End Structure
    Public Structure requestlisttype
        Dim date_Renamed As String
        Dim time As String
        Dim status As String
        Dim meigara As String
        Dim meigaracode As String
        Dim tradeType As String
        Dim AccountCd As String
        Dim OrderValue As String
        Dim OrderPrice As String

        Dim https As String
        Dim Detailshttps As String
    End Structure

End Module
