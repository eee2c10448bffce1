' Parses order-list and order-detail HTML into the form-level Requestlist array, and pulls single
' values from trading pages: hidden form fields, a contract-month option, a repayment position
' number with its next-page link, and order-type flags. The two stock list parsers split the page
' into lines and walk table cells with a counter that resets after each order row. The futures
' list parser matches orders with a regex and, for each match, fetches the detail page through
' GetoHttp and reads ObjWebResponse with subGetFtDetailRequest1. The list parsers fill entries
' from index 1 and return the filled count. Relative links are prefixed with basedir, and
' fncGetRepaymentNo sets PaymentDivision and PaymentRemainValue when it splits an order.
Imports System.Web
Imports VB = Microsoft.VisualBasic

Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form
#Region "親・子共通"


#Region "コマンドセンドタイマー"


#End Region

#End Region
#Region "親用プロシージャ"

#Region "注文データ取得"

    ''' <summary>
    ''' Each line whose first tag starts with td class="ta1 (double or single quote) advances num,
    ''' and that cell's data is read from a fixed number of lines further down. The ninth such cell
    ''' closes an order row. A trailing row with fewer than nine cells stays in the array but is not
    ''' counted.
    ''' </summary>
    Private Function fncGetStkRequestlist(ByRef inputdata As String) As Short
        '読み込んだデータを1行づつ入れる配列
        '指定カラムを入れる配列
        '最後にデータをいれたカウンター
        'テーブルの行パース用
        Dim str1(10000) As String
        Dim str2(1000) As String
        Dim str5(1000) As String
        Dim str4(1000) As String
        Dim returncount As Short = 1
        ' ReDim without Preserve drops any earlier list, and index 0 is left unused.
        ReDim Requestlist(returncount)

        Dim num As Short = 0
        Dim B As Short
        Dim i, J, a, b1 As Short
        Dim c As String

        ' B receives the line count and fixes the outer bound. VB evaluates a For bound once, so
        ' reusing B as the loop variable in cases 8 and 9 does not change how many lines are
        ' scanned.
        token(inputdata, vbLf, str1, B)

        '解析開始1行目から順番に捜して、. . .

        'テーブル開始: <table　が第２テーブルだ
        For i = 1 To B

            ' Clears the pieces the test below reads, so leftovers from an earlier line cannot
            ' satisfy it when this line has fewer delimiters.
            str2(1) = "" : str2(2) = "" : str2(3) = "" : str5(1) = "" : str5(2) = "" : str5(3) = ""
            token(str1(i), ">", str2, J)
            ' Text before the first '>' split on '<' leaves the tag body in str5(2). For example,
            ' '<td class="ta1">' gives 'td class="ta1"', whose first 13 characters are exactly 'td
            ' class="ta1'.
            token(str2(1), "<", str5, a)
            If Mid(str5(2), 1, 13) = "td class=""ta1" Or Mid(str5(2), 1, 13) = "td class='ta1" Then

                num = num + 1
                Select Case num
                    Case 1
                        'テーブル日時部分まで検索------------------------------------------
                        token(str1(i + 3), ">", str2, J)
                        ' Date and time sit three and four lines below the cell, and only five
                        ' characters after the first '>' are kept from each.
                        Requestlist(returncount).date_Renamed = Mid(str2(2), 1, 5)
                        '--------------------------------------------------------------
                        token(str1(i + 4), ">", str2, J)
                        Requestlist(returncount).time = Mid(str2(2), 1, 5)

                    Case 2
                        'テーブル売買状態部分まで検索------------------------------------------
                        token(str1(i + 2), ">", str2, J)
                        token(str2(2), "<", str5, a)
                        ' Only the first three characters of the status text are stored.
                        Requestlist(returncount).status = Mid(str5(1), 1, 3)
                    Case 3
                        'テーブル銘柄部分まで検索------------------------------------------
                        token(str1(i + 2), ">", str2, J)
                        token(str2(1), "<", str5, a)
                        ' Tabs are removed and spacealldel is applied before the name is stored;
                        ' the code on the next line is cut to four characters.
                        Requestlist(returncount).meigara = spacealldel(fncchardel(str5(1), vbTab))
                        'テーブル銘柄コード部分まで検索------------------------------------------
                        token(str1(i + 3), ">", str2, J)
                        Requestlist(returncount).meigaracode = Mid(str2(2), 1, 4)
                    Case 4
                        'テーブル売買区分まで検索------------------------------------------
                        token(str1(i + 2), ">", str2, J)
                        token(str2(2), "<", str5, a)
                        Requestlist(returncount).tradeType = str5(1)

                    Case 5
                        'テーブル預り区分部分まで検索------------------------------------------
                        token(str1(i + 2), ">", str2, J)
                        token(str2(2), "<", str5, a)
                        Requestlist(returncount).AccountCd = str5(1)

                    ' Nothing is stored for the sixth cell, but it still counts toward the nine
                    ' cells of a row.
                    Case 6
                        'テーブルその他値段（スキップ）
                    Case 7
                        '値段の処理
                        'テーブル注文数量部分まで検索------------------------------------------
                        token(str1(i + 2), ">", str2, J)
                        token(str2(2), "<", str5, a)
                        ' Splitting on a space keeps only the first word, so '100 株' stores '100'.
                        token(str5(1), " ", str4, b1)
                        Requestlist(returncount).OrderValue = str4(1)
                    Case 8
                        'テーブル注文単価部分まで検索------------------------------------------
                        For B = i + 2 To i + 7
                            token(str1(B), ">", str2, J)
                            If J >= 3 Then
                                token(str2(2), "<", str5, a)
                                token(str5(1), " ", str4, b1)
                                Requestlist(returncount).OrderPrice = str4(1)
                                Exit For
                            End If
                        Next B

                    Case 9
                        'テーブル注文部分まで検索------------------------------------------
                        For B = i + 3 To i + 15
                            token(str1(B), ">", str2, J)
                            If J >= 4 Then

                                token(str2(3), "<", str5, a)
                                If str5(1) = "取消" Then
                                    'テーブル注文リンク部分まで検索------------------------------------------
                                    token(str2(2), "<", str5, a)
                                    ' Quotes are stripped and the seven characters of 'a href='
                                    ' are dropped. For example, '<td><a href="/p">取消</a>' gives 'a
                                    ' href=/p' and then '/p'.
                                    c = fncchardel(str5(2), """")
                                    ' Skips the link when nothing follows the seven-character
                                    ' prefix.
                                    If Len(c) - 7 >= 1 Then
                                        Requestlist(returncount).https = basedir & Mid(c, 8, Len(c) - 7)
                                    Else

                                    End If
                                    Exit For
                                Else
                                End If
                            Else
                            End If
                        Next B

                        ' The row closes even when no cancel link was found, so that row's https
                        ' stays unset.
                        returncount = returncount + 1
                        ReDim Preserve Requestlist(returncount)
                        num = 0
                    Case Else

                End Select

            End If

        Next i
        ' returncount points at the next empty slot, so one less is the completed row count. This
        ' is 0 when no row closed.
        fncGetStkRequestlist = returncount - 1
    End Function
    ''' <summary>
    ''' Uses the same line walk for another table layout. Each matching cell is read from its own
    ''' line, not from lines below it. Eleven matching cells make one row, and the eleventh only
    ''' closes it.
    ''' </summary>
    Private Function fncGetStkRequestlist2(ByRef inputdata As String) As Short
        '読み込んだデータを1行づつ入れる配列
        '指定カラムを入れる配列
        '最後にデータをいれたカウンター
        'テーブルの行パース用
        Dim str1(10000) As String
        Dim str2(1000) As String
        Dim str5(1000) As String
        Dim returncount As Short = 1
        ' ReDim Preserve keeps whatever entries 0 and 1 already held; only the fields written
        ' below are replaced.
        ReDim Preserve Requestlist(returncount)

        Dim num As Short = 0
        Dim B As Short
        Dim i, J, a As Short
        Dim hubaribai As String = ""
        token(inputdata, vbLf, str1, B)

        '解析開始1行目から順番に捜して、. . .

        For i = 1 To B

            str2(1) = "" : str2(2) = "" : str2(3) = "" : str2(4) = "" : str2(5) = "" : str5(1) = "" : str5(2) = "" : str5(3) = ""
            token(str1(i), ">", str2, J)
            token(str2(1), "<", str5, a)
            ' Each Mid length equals its literal's length (30, 30, 33, 32, 33), so a line counts
            ' as a cell only when its tag begins with one of these exact attribute orders.
            If Mid(str5(2), 1, 30) = "TD align=""center"" valign=""top""" Or Mid(str5(2), 1, 30) = "TD valign=""top"" align=""center""" Or Mid(str5(2), 1, 33) = "TD align=""center"" valign=""middle""" Or Mid(str5(2), 1, 32) = "TD align=""right"" valign=""middle""" Or Mid(str5(2), 1, 33) = "TD align=""right""  valign=""middle""" Then
                num = num + 1

                Select Case num
                    Case 1

                        '取消リンク
                        str5(2) = ""
                        ' The link is the text between the first pair of double quotes after the
                        ' cell tag. For example, '<TD ...><a href="/c.do">' gives '/c.do'. An
                        ' empty piece means no link.
                        token(str1(i), ">", str2, J)
                        token(str2(2), """", str5, a)
                        If str5(2) <> "" Then
                            Requestlist(returncount).https = basedir & str5(2)
                        Else
                            Requestlist(returncount).https = ""
                        End If


                    Case 2
                        'アカウント
                        token(str1(i), ">", str2, J)
                        token(str2(2), "<", str5, a)
                        Requestlist(returncount).AccountCd = str5(1)

                    Case 3
                        '銘柄
                        token(str1(i), ">", str2, J)
                        token(str2(5), "<", str5, a)
                        ' Full-width parentheses and 株 are stripped and the name is cut to eight
                        ' characters. The code is the last four characters of the seventh '>'
                        ' piece.
                        Requestlist(returncount).meigara = Mid(fncchardel(fncchardel(fncchardel(str5(1), "（"), "株"), "）"), 1, 8)
                        token(str2(7), "<", str5, a)
                        Requestlist(returncount).meigaracode = Microsoft.VisualBasic.Right(str5(1), 4)


                    Case 4
                        '信用取引の売買区分のため、決済区分が返済だったら(以前購入の株を売るときに買い返す)現物はテーブルよむ
                        token(str1(i), ">", str2, J)
                        token(str2(2), "<", str5, a)

                        ' Builds the prefix used in case 5: 現物 gives 現物:, 新規 gives 信新: and 返済
                        ' gives 信返:. These are checked in the second piece first, then 返済 in the
                        ' fifth piece; otherwise the prefix is empty.
                        If Mid(str5(1), 1, 2) = "現物" Then
                            hubaribai = "現物:"

                        ElseIf Mid(str5(1), 1, 2) = "新規" Then

                            hubaribai = "信新:"
                        ElseIf Mid(str5(1), 1, 2) = "返済" Then
                            hubaribai = "信返:"
                        Else
                            token(str2(5), "<", str5, a)

                            If Mid(str5(1), 1, 2) = "返済" Then
                                hubaribai = "信返:"
                            Else
                                hubaribai = ""
                            End If
                        End If


                    Case 5
                        '売買区分
                        token(str1(i), ">", str2, J)
                        token(str2(4), "<", str5, a)
                        ' Joins the case-4 prefix to the cell text, so 信新: and 買 store 信新:買.
                        Requestlist(returncount).tradeType = hubaribai & str5(1)

                    Case 6
                        '株数
                        token(str1(i), ">", str2, J)
                        token(str2(2), "<", str5, a)
                        Requestlist(returncount).OrderValue = str5(1)


                    Case 7
                        '単価
                        token(str1(i), ">", str2, J)
                        token(str2(2), "<", str5, a)
                        Requestlist(returncount).OrderPrice = str5(1)

                    Case 8

                        '受注日時
                        token(str1(i), ">", str2, J)
                        token(str2(2), "<", str5, a)
                        Requestlist(returncount).date_Renamed = str5(1)
                        token(str2(3), "<", str5, a)
                        ' The square brackets around the time are removed.
                        Requestlist(returncount).time = fncchardel(fncchardel(str5(1), "["), "]")

                    ' The validity cell is counted but not stored.
                    Case 9
                    '有効期限
                    Case 10
                        '売買状態
                        token(str1(i), ">", str2, J)
                        token(str2(5), "<", str5, a)
                        Requestlist(returncount).status = str5(1)


                    ' The eleventh matching cell closes the row whatever its content.
                    Case 11

                        returncount = returncount + 1
                        ReDim Preserve Requestlist(returncount)
                        num = 0
                End Select

            Else
            End If

        Next i
        fncGetStkRequestlist2 = returncount - 1
    End Function
    ''' <summary>
    ''' Each regex match is one futures order: after ']' it captures the anchor's link and order
    ''' number, then six '/'-separated fields ending at '&lt;'. One detail page is requested per
    ''' match, and entries fill in page order.
    ''' </summary>
    Private Function fncGetFtRequestlist1(ByVal inputdata As String) As Short
        Dim str1(100) As String
        Dim B As Short
        Dim orderdate As String
        Dim ordertime As String
        Dim ordervalue As String
        Dim orderprice As String
        Dim patan As String
        Dim patan1 As System.Text.RegularExpressions.Regex
        Dim m1 As System.Text.RegularExpressions.Match
        Dim strurl, orderNo, meigara, sesstion, baibai, orderkubun, status1, status2 As String
        Dim num2 As Short


        patan = "\].*?<a href=""(?<url>.*?)"".*?>(?<orderno>.*?)<.*?/a>/(?<meigara>.*?)/(?<sesstion>.*?)/(?<baibai>.*?)/(?<orderkubun>.*?)/(?<status>.*?)/(?<status2>.*?)<"
        ' Singleline lets '.' cross line breaks, and the lazy quantifiers stop each group at the
        ' nearest delimiter.
        patan1 = New System.Text.RegularExpressions.Regex(patan, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        m1 = patan1.Match(inputdata)
        orderdate = ""
        ordertime = ""
        ordervalue = ""
        orderprice = ""

        Dim num As Short = 0
        Do While m1.Success
            strurl = m1.Groups("url").Value
            orderNo = m1.Groups("orderno").Value
            meigara = m1.Groups("meigara").Value
            sesstion = m1.Groups("sesstion").Value
            baibai = m1.Groups("baibai").Value
            orderkubun = m1.Groups("orderkubun").Value
            status1 = m1.Groups("status").Value
            status2 = m1.Groups("status2").Value

            num = num + 1
            ' Entries are filled from index 1, and the first match starts the list over. With no
            ' match nothing is resized and 0 is returned, so callers read only 1 to the returned
            ' count.
            If num = 1 Then ReDim Requestlist(num) Else ReDim Preserve Requestlist(num)
            'urlを分解し正しい形にして
            token(strurl, "&", str1, B)
            ' Turns '&amp;' in the href back into '&'. Each piece after the first that starts with
            ' 'amp;' loses those letters, so 'a.do?x=1&amp;y=2' becomes 'a.do?x=1&y=2'. A bare
            ' 'amp;' piece is dropped together with its '&'.
            For num2 = 1 To B
                If num2 = 1 Then
                    strurl = str1(num2)
                ElseIf Mid(str1(num2), 1, 4) = "amp;" Then
                    If Len(str1(num2)) > 4 Then
                        strurl = strurl & "&" & Mid(str1(num2), 5, Len(str1(num2)) - 4)
                    Else
                    End If
                Else
                    strurl = strurl & "&" & str1(num2)
                End If
            Next num2
            Requestlist(num).AccountCd = "先物"
            ' The month label is the first two characters after the first '-' in the symbol text.
            ' Names starting with 日経225ミニ get the ミニ label and code 1005; all others get the 先物
            ' label and code 1006.
            token(meigara, "-", str1, B)


            If Mid(meigara, 1, 7) = "日経225ミニ" Then
                Requestlist(num).meigara = "225ミニ(" & Mid(str1(2), 1, 2) & "月)"
                Requestlist(num).meigaracode = "1005"
            Else
                Requestlist(num).meigara = "225先物(" & Mid(str1(2), 1, 2) & "月)"
                Requestlist(num).meigaracode = "1006"
            End If

            ' Only these four words set tradeType; any other leaves it unset.
            If baibai = "売建" Then
                Requestlist(num).tradeType = "先新:売"
            ElseIf baibai = "買建" Then
                Requestlist(num).tradeType = "先新:買"
            ElseIf baibai = "買戻" Then
                Requestlist(num).tradeType = "先返:買"
            ElseIf baibai = "転売" Then
                Requestlist(num).tradeType = "先返:売"
            Else
            End If

            ' strURI is form-level and is overwritten for each order.
            strURI = basedir + strurl
            GetoHttp(strURI, "Get_先物注文訂正・取り消し詳細表示")
            '詳細画面を読み込み、日時、数量、単価を取得
            orderdate = ""
            ordertime = ""
            ordervalue = ""
            orderprice = ""
            subGetFtDetailRequest1(ObjWebResponse, orderdate, ordertime, ordervalue, orderprice)
            Requestlist(num).date_Renamed = orderdate
            Requestlist(num).time = ordertime
            Requestlist(num).OrderValue = ordervalue
            Requestlist(num).OrderPrice = orderprice

            'ステータスを入力する
            '逆指値の場合はstatus2
            If orderkubun = "逆指値注文" Then
                ' For 逆指値注文 the state is read from the last field instead of the first status
                ' field.
                status1 = status2
            Else
            End If
            ' Only three characters are stored, but the Select below tests the full text.
            Requestlist(num).status = Mid(status1, 1, 3)
            'status1の3文字まで取得
            ''約定待ちの場合はhttpsを挿入、取消リンクと訂正リンク
            Select Case status1
                ' Only orders in these three states keep a link for cancelling or correcting.
                Case "執行待ち", "執行中", "待機中"
                    Requestlist(num).https = basedir + strurl
                Case Else
                    Requestlist(num).https = ""
            End Select


            m1 = m1.NextMatch
        Loop

        ' num counts the matches, which equals the number of entries filled.
        fncGetFtRequestlist1 = num
    End Function
    '先物リクエストリストの詳細部分
    Private Sub subGetFtDetailRequest1(ByRef inputdata As String, ByRef orderdate As String, ByRef ordertime As String, ByRef ordervalue As String, ByRef orderprice As String)
        Dim patan As String
        Dim patan1 As System.Text.RegularExpressions.Regex
        Dim m1 As System.Text.RegularExpressions.Match
        Dim datetime As String
        ' Captures the date-time after 受注日時:<br> up to </div>, the quantity between 発注数量: and 枚,
        ' and the price after 注文単価: up to <br>. On no match the ByRef outputs are left as the
        ' caller set them.
        patan = ".*?受注日時:<br>.*?>(?<datetime>.*?)</div>.*?発注数量:(?<ordervalue>.*?)枚.*?注文単価:(?<orderprice>.*?)<br>"
        patan1 = New System.Text.RegularExpressions.Regex(patan, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        m1 = patan1.Match(inputdata)
        If (m1.Success) Then
            datetime = m1.Groups("datetime").Value
            ' After CR, LF and tab are removed, characters 4 to 8 give the date and 10 to 14 the
            ' time. For example, 'abcMM/DD hh:mm' gives 'MM/DD' and 'hh:mm'.
            orderdate = Mid(fncchardel(fncchardel(fncchardel(datetime, vbCr), vbLf), vbTab), 4, 5)
            ordertime = Mid(fncchardel(fncchardel(fncchardel(datetime, vbCr), vbLf), vbTab), 10, 5)
            ordervalue = m1.Groups("ordervalue").Value
            ' The yen sign, line breaks, tabs and half- and full-width spaces are stripped from
            ' the price.
            orderprice = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(m1.Groups("orderprice").Value, "円"), vbCr), vbLf), vbTab), " "), "　")

        Else
        End If
    End Sub
    '先物リクエストリストの詳細部分
    Private Sub subGetFtDetailRequest4m(ByRef inputdata As String, ByRef orderdate As String, ByRef ordertime As String, ByRef ordervalue As String, ByRef orderprice As String)
        Dim patan As String
        Dim patan1 As System.Text.RegularExpressions.Regex
        Dim m1 As System.Text.RegularExpressions.Match
        Dim datetime As String
        ' Reads another detail layout. The price and the quantity before 株 follow 注文内容 on
        ' successive <br> lines, and the date-time runs from the line after 約定数量<br> up to 受注.
        patan = "注文内容.*?</font><br>(?<orderprice>.*?)<br>(?<ordervalue>.*?)株.*?約定数量<br>.*?<br>(?<datetime>.*?)受注"
        patan1 = New System.Text.RegularExpressions.Regex(patan, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        m1 = patan1.Match(inputdata)
        If (m1.Success) Then
            datetime = m1.Groups("datetime").Value
            ' The date is characters 1 to 5 and the time 7 to 11, with one separator between them.
            orderdate = Mid(datetime, 1, 5)
            ordertime = Mid(datetime, 7, 5)
            ordervalue = m1.Groups("ordervalue").Value
            orderprice = fncchardel(fncchardel(m1.Groups("orderprice").Value, "円"), "P")
            ' After 円 and P are removed, a leading 指値 is cut when at least three characters
            ' remain, so '指値15000' gives '15000'.
            If Len(orderprice) >= 3 Then
                If Mid(orderprice, 1, 2) = "指値" Then
                    orderprice = Mid(orderprice, 3, Len(orderprice) - 2)
                Else
                End If
            Else
            End If
        Else
        End If
    End Sub

#End Region
#Region "注文訂正用データ取得"

#Region "返済注文用Url取得"

    ''' <summary>
    ''' Reads the first position on the page: its [number] and the quantity before 枚. If that
    ''' quantity covers OrderValue and the number equals RepaymentNo, it returns empty, meaning this
    ''' page holds the position. Otherwise it returns basedir plus the 次へ link after 上へ with
    ''' &amp;amp; unescaped, or empty when there is no such link. For example, with OrderValue 3 and
    ''' first position [2] 5, RepaymentNo 2 returns empty, while RepaymentNo 1 follows the link.
    ''' </summary>
    Private Function fncGetNextRepaymentUrl(ByRef inputdata As String, ByRef OrderValue As String, ByRef RepaymentNo As Integer) As String
        Dim str1(100) As String
        Dim B, i As Short
        Dim patan1 As String
        Dim patan01 As System.Text.RegularExpressions.Regex
        Dim m1 As System.Text.RegularExpressions.Match
        Dim RepaymentValue, RepaymentUrl As String

        patan1 = ".*?\[(?<No>.*?)\].*?買戻可能数量:(?<Value>.*?)枚"
        patan01 = New System.Text.RegularExpressions.Regex(patan1, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        m1 = patan01.Match(inputdata)

        fncGetNextRepaymentUrl = ""
        If (m1.Success) Then

            RepaymentValue = m1.Groups("Value").Value
            '既に訂正する注文の数量より多ければ前画面へ


            If Val(RepaymentValue) >= Val(OrderValue) And CInt(m1.Groups("No").Value) = RepaymentNo Then
            Else

                patan1 = ".*?上へ.*?<a href=""(?<Url>.*?)"">次へ"
                patan01 = New System.Text.RegularExpressions.Regex(patan1, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
                m1 = patan01.Match(inputdata)
                If (m1.Success) Then
                    RepaymentUrl = m1.Groups("Url").Value
                    'urlを分解し正しい形にする
                    token(RepaymentUrl, "&", str1, B)
                    For i = 1 To B
                        If i = 1 Then
                            RepaymentUrl = str1(i)
                        ElseIf Mid(str1(i), 1, 4) = "amp;" Then
                            If Len(str1(i)) > 4 Then
                                RepaymentUrl = RepaymentUrl & "&" & Mid(str1(i), 5, Len(str1(i)) - 4)
                            Else
                            End If
                        Else
                            RepaymentUrl = RepaymentUrl & "&" & str1(i)
                        End If
                    Next i
                    fncGetNextRepaymentUrl = basedir & RepaymentUrl

                Else
                End If
            End If


        Else
        End If


    End Function

    '最小一致番号を求めるFunction
    Private Function fncGetRepaymentNo(ByRef inputdata As String, ByRef OrderValue As String) As Integer
        Dim i, j, l1, l2, l3 As Integer
        Dim patan1 As String
        Dim patan01 As System.Text.RegularExpressions.Regex
        Dim m1 As System.Text.RegularExpressions.Match

        ' i and j track the smallest quantity that still covers OrderValue and its number, and l2
        ' and l3 track the smallest quantity overall. For example, [1] 10, [2] 4, [3] 6 with an
        ' order of 5 returns 3. On ties the first position wins, since both tests use a strict
        ' less-than.
        patan1 = ".*?\[(?<No>.*?)\].*?買戻可能数量:.*?<div.*?>(?<Value>.*?)枚"
        patan01 = New System.Text.RegularExpressions.Regex(patan1, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        m1 = patan01.Match(inputdata)

        i = 0
        j = 9999999
        l2 = 9999999
        l3 = 1

        Do While m1.Success
            ' The captured text is converted implicitly, so non-numeric text raises a conversion
            ' error.
            l1 = m1.Groups("Value").Value
            If l1 >= CInt(OrderValue) And l1 < j Then
                j = l1
                i = m1.Groups("No").Value
            Else
            End If

            If l1 < l2 Then
                l2 = l1
                l3 = m1.Groups("No").Value
            Else
            End If
            m1 = m1.NextMatch
        Loop


        ' No position covers the order, so the order is split. With [1] 5, [2] 3 and an order of
        ' 8, this returns 2, OrderValue becomes 3 and PaymentRemainValue becomes 5. With no
        ' positions on the page it returns 0 and OrderValue is left as it is.
        If i = 0 And l2 <> 9999999 Then

            ' These form fields are set only in the split case; this function does not reset them
            ' otherwise.
            PaymentDivision = True
            PaymentRemainValue = CInt(OrderValue) - l2
            fncGetRepaymentNo = l3

            OrderValue = l2
        Else
            fncGetRepaymentNo = i
        End If
    End Function
#End Region
#Region "全部ねりこんだバージョン"
    ''' <summary>
    ''' Returns 'name=value' for the id-th hidden field, counting from 1, whose name equals
    ''' searchname. Double-quoted attributes are scanned first, and single-quoted ones only when
    ''' that finds nothing. The result is empty when there are fewer than id such fields, and always
    ''' empty for an id of 0 or less.
    ''' </summary>
    Private Function fncGetHiddenNamenValue(ByRef inputdata As String, ByRef searchname As String, ByRef id As Short) As String
        Dim patan1 As String
        Dim patan01 As System.Text.RegularExpressions.Regex
        Dim m1 As System.Text.RegularExpressions.Match
        Dim Name1, value1 As String
        Dim Counter As Short


        ' Takes the first quoted text after 'name' and the first after 'value', so the field's
        ' name attribute must come before its value.
        patan1 = """hidden.*?name.*?""(?<name>.*?)"".*?value.*?""(?<value>.*?)"""
        patan01 = New System.Text.RegularExpressions.Regex(patan1, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        m1 = patan01.Match(inputdata)
        Counter = 0
        fncGetHiddenNamenValue = ""
        Do While m1.Success
            Name1 = m1.Groups("name").Value
            value1 = m1.Groups("value").Value

            If Name1 = searchname Then
                Counter = Counter + 1
                If Counter = id Then
                    fncGetHiddenNamenValue = searchname & "=" & value1
                Else
                End If
            Else
            End If

            m1 = m1.NextMatch
        Loop

        If fncGetHiddenNamenValue = "" Then
            Counter = 0
            fncGetHiddenNamenValue = ""
            patan1 = "'hidden.*?name.*?'(?<name>.*?)'.*?value.*?'(?<value>.*?)'"
            patan01 = New System.Text.RegularExpressions.Regex(patan1, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
            m1 = patan01.Match(inputdata)



            Do While m1.Success
                Name1 = m1.Groups("name").Value
                value1 = m1.Groups("value").Value

                If Name1 = searchname Then
                    Counter = Counter + 1
                    If Counter = id Then
                        fncGetHiddenNamenValue = searchname & "=" & value1
                    Else
                    End If
                Else
                End If

                m1 = m1.NextMatch
            Loop

        Else
        End If
    End Function

    '期近を取得するファンクション
    Private Function fncGetContractMonthId(ByRef inputdata As String, ByRef id As Short) As String
        Dim patan1 As String
        Dim patan01 As System.Text.RegularExpressions.Regex
        Dim m1 As System.Text.RegularExpressions.Match
        Dim strurl, kakudate As String
        Dim Counter As Short
        Dim tukigoto As Short


        ' Walks the option entries and keeps those whose text, stripped of line breaks, tabs and
        ' spaces, reads as a date in a month divisible by 3. It returns the option value of the
        ' id-th kept entry, counting from 0, or 期近 when there are too few. For example, months 1,
        ' 3 and 6 with id 1 give the month-6 option's value.
        patan1 = "option value=""(?<optioncode>.*?)"".*?>(?<yyyymmdd>.*?)<"
        patan01 = New System.Text.RegularExpressions.Regex(patan1, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        m1 = patan01.Match(inputdata)
        Counter = 0
        fncGetContractMonthId = "期近"
        Do While m1.Success
            strurl = m1.Groups("optioncode").Value
            kakudate = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(m1.Groups("yyyymmdd").Value, vbCr), vbLf), vbTab), " "), "　")

            'Dateかどうかチェック
            If IsDate(kakudate) Then
                ' Format gives the two-digit month text, which is converted implicitly to Short.
                tukigoto = Format(CDate(kakudate), "MM")
            Else
                ' Options that are not dates neither match nor advance the count.
                GoTo NEXTStep
            End If

            If tukigoto Mod 3 = 0 Then
                If Counter = id Then
                    fncGetContractMonthId = strurl
                    Exit Do
                Else
                    Counter = Counter + 1
                End If
            Else
            End If
NEXTStep:
            m1 = m1.NextMatch
        Loop


    End Function

    '逆指値かどうかを見てTrueを返す
    Private Function fncCounterbidCancelPageft(ByRef inputdata As String) As Boolean
        Dim patan0 As String
        Dim patan01 As System.Text.RegularExpressions.Regex
        Dim m1 As System.Text.RegularExpressions.Match
        Dim orderkubun As String
        Dim returncode As Boolean


        ' The greedy '.*' before 注文区分: makes the last occurrence on the page the one that is read.
        patan0 = ".*注文区分:(?<orderkubun>.*?)<"
        patan01 = New System.Text.RegularExpressions.Regex(patan0, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        m1 = patan01.Match(inputdata)
        returncode = False
        If (m1.Success) Then
            orderkubun = m1.Groups("orderkubun").Value
            ' True only when that value is exactly 逆指値注文; a page without 注文区分: gives False.
            If orderkubun = "逆指値注文" Then
                returncode = True
            Else
            End If
        Else
        End If

        fncCounterbidCancelPageft = returncode

    End Function

#End Region
#End Region
#Region "買建売建での最大、最小数量の設定"
#End Region
#Region "買戻画面"

    '逆指値付通常注文かどうかを見てTrueを返す
    Private Function fncWbidCancelPageft(ByRef inputdata As String) As Boolean
        Dim patan0 As String
        Dim patan01 As System.Text.RegularExpressions.Regex
        Dim m1 As System.Text.RegularExpressions.Match
        Dim orderkubun As String
        Dim returncode As Boolean


        ' Reads the same last 注文区分: value as fncCounterbidCancelPageft but tests for 逆指値付通常注文, so
        ' the two checks never both return True for one page.
        patan0 = ".*注文区分:(?<orderkubun>.*?)<"
        patan01 = New System.Text.RegularExpressions.Regex(patan0, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        m1 = patan01.Match(inputdata)
        returncode = False
        If (m1.Success) Then
            orderkubun = m1.Groups("orderkubun").Value
            If orderkubun = "逆指値付通常注文" Then
                returncode = True
            Else
            End If
        Else
        End If

        fncWbidCancelPageft = returncode

    End Function

#End Region

#Region "パラメーターを受けてコマンドをセットしてスレッド待機"

#End Region


#End Region
#Region "以下子用"
#End Region
End Class
