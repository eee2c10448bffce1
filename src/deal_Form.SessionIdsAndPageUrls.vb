' Parses HTML pages from the broker site and pulls out the session tokens, page URLs and form
' parameters that later requests need. It stores them in class fields (SessionID, EngineID,
' Mobile1ID to Mobile3ID, jgiwwwID, attrSrcKey, encodePrm) or returns them as strings. Most
' methods split the page into lines with token, split a matching line again on ">", "<", ";" or a
' double quote, and pick pieces by position from index 1; the URL finders run Singleline regular
' expressions over the whole page instead. The futures helpers also read form state (meigara_code,
' Futures_Option, MonthlyContractMonth) to choose which listed contract to return. Each method
' clears or defaults its result first, so a page that does not match gives an empty value, except
' subGetAttrSrcKey, which keeps the previous key.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Text.RegularExpressions
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

#Region "証券会社サイトに応じて修正必要"

    ''' <summary>
    ''' Scans each line for its first double-quoted value, splits that value on ";" and reads the
    ''' BV_SessionID= and BV_EngineID= parts from it. Example: a line holding
    ''' href="/x.do;BV_SessionID=ABC?p=1" gives the pieces "/x.do" and "BV_SessionID=ABC?p=1";
    ''' cutting at "?" and dropping the 13-character prefix leaves SessionID "ABC".
    ''' </summary>
    Private Sub subGetSessionID(ByRef inputdata As String)
        Dim htmldata(10000) As String
        Dim outdata1(1000) As String
        Dim outdata(1000) As String
        Dim outdata3(1000) As String

        Dim loopcnt As Short
        Dim v As Short
        Dim cnt1 As Short
        Dim cnt2 As Short
        Dim cnt3 As Short

        ' Both fields start empty, so a page without such a part leaves them empty for callers.
        SessionID = ""
        EngineID = ""

        Call token(inputdata, vbLf, htmldata, cnt1)

        For loopcnt = 1 To cnt1

            Call token(htmldata(loopcnt), """", outdata1, cnt2)

            Call token(outdata1(2), ";", outdata, cnt2)

            For v = 1 To cnt2
                If Mid(outdata(v), 1, 13) = "BV_SessionID=" Then
                    ' Cutting at "?" drops any query string that follows the ID in the same piece.
                    Call token(outdata(v), "?", outdata3, cnt3)
                    SessionID = Mid(outdata3(1), 14, Len(outdata3(1)) - 13)
                    ' A value starting with "XXXX" is treated as no ID at all.
                    If Mid(SessionID, 1, 4) = "XXXX" Then
                        SessionID = ""
                    Else

                    End If
                Else

                End If
                If Mid(outdata(v), 1, NTP_REF_ID) = "BV_EngineID=" Then
                    ' The EngineID value is read from character 13, just after the 12 characters
                    ' of "BV_EngineID=".
                    EngineID = Mid(outdata(v), 13, Len(outdata(v)) - NTP_REF_ID)
                    If Mid(EngineID, 1, 4) = "XXXX" Then
                        EngineID = ""
                    Else

                    End If
                Else

                End If
            Next

            ' The search stops at the first line that yields a session ID. EngineID is set on
            ' every line where it is found, so a later line up to that point can replace an
            ' earlier one.
            If SessionID <> "" Then
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the link whose text is 価格情報 that follows the 証拠金情報 heading, with "&amp;amp;" turned
    ''' back into "&amp;". Returns "" if the page has no such link.
    ''' </summary>
    Private Function fncGetKakakuUrl(ByRef inputdata As String) As String
        Dim htmldata(10000) As String
        Dim tmp1 As String
        Dim itmp As Short
        Dim loopcnt0 As Short

        ' Singleline lets ".*" cross line breaks. The greedy ".*" parts push the match to the last
        ' 価格情報 link in the page, and the lazy group then holds only the text between that link's
        ' opening quote and its closing quote before ">価格情報".
        Dim RegularExpression As String = "証拠金情報.*a href.*""(?<kakakuurl>.*?)"">価格情報"
        Dim r As New Regex(RegularExpression, RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        Dim m As Match = r.Match(inputdata)

        fncGetKakakuUrl = ""
        If m.Success Then
            tmp1 = m.Result("${kakakuurl}")

            ' Splitting on "&" and dropping a leading "amp;" turns "&amp;" into "&". Example:
            ' "a.do?x=1&amp;y=2" becomes "a.do?x=1&y=2". A piece that is only "amp;" is
            ' dropped without adding "&".
            Call token(tmp1, "&", htmldata, loopcnt0)

            For itmp = 1 To loopcnt0
                If itmp = 1 Then
                    ' The first piece is the text before any "&" and is kept as it is.
                    fncGetKakakuUrl = htmldata(itmp)
                Else
                    If Mid(htmldata(itmp), 1, 4) = "amp;" Then
                        If Len(htmldata(itmp)) > 4 Then
                            fncGetKakakuUrl = fncGetKakakuUrl & "&" & Mid(htmldata(itmp), 5, Len(htmldata(itmp)) - 4)
                        Else

                        End If
                    Else
                        fncGetKakakuUrl = fncGetKakakuUrl & "&" & htmldata(itmp)
                    End If
                End If
            Next
        Else

        End If

    End Function

    ''' <summary>
    ''' Returns the href of the 板情報 link after 先物OP価格情報, or "" when nothing matches. Each later
    ''' match found by NextMatch replaces the value, so the last match is returned.
    ''' </summary>
    Private Function fncGetItaUrl(ByRef inputdata As String) As String
        Dim tmp1 As String

        Dim RegularExpression As String = "先物OP価格情報.*a href.*""(?<itaurl>.*?)"">板情報"
        Dim r As New Regex(RegularExpression, RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        Dim m As Match = r.Match(inputdata)

        fncGetItaUrl = ""
        Do While m.Success

            tmp1 = m.Groups.Item("itaurl").Value
            fncGetItaUrl = tmp1

            m = m.NextMatch()
        Loop

    End Function

    ''' <summary>
    ''' Puts the path before doSelectInit in the 新規注文 link into Mobile1ID. It then splits the text
    ''' after that link's last ";" at "?" into Mobile2ID and Mobile3ID. Example:
    ''' href="/m/doSelectInit.do;K1?q=2"&gt;新規注文 gives "/m/", "K1" and "q=2". All three stay empty
    ''' when the pattern is not found.
    ''' </summary>
    Private Sub subGetMobileID(ByRef inputdata As String)
        Dim htmldata(10) As String
        Dim cnt0 As Short
        Dim tmp1 As String

        Dim RegularExpression As String = "注文.*a href.*""(?<Mobile1>.*?)doSelectInit.*;(?<Mobile2>.*?)"">新規注文"
        Dim r As New Regex(RegularExpression, RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        Dim m As Match = r.Match(inputdata)

        Mobile1ID = ""
        Mobile2ID = ""
        Mobile3ID = ""
        If m.Success Then
            Mobile1ID = m.Groups.Item("Mobile1").Value
            tmp1 = m.Groups.Item("Mobile2").Value
            Call token(tmp1, "?", htmldata, cnt0)
            Mobile2ID = htmldata(1)
            Mobile3ID = htmldata(2)
        Else

        End If

    End Sub

#End Region

#Region "以下は、証券会社サイトに依存しない"
    ''' <summary>
    ''' Finds the first line that begins with &lt;FRAME name="CT, takes the text after its first ";"
    ''' and keeps it up to the next double quote. Example: &lt;FRAME name="CT" src="/a.do;ID9"
    ''' ...&gt; gives jgiwwwID "ID9".
    ''' </summary>
    Private Sub subGetJgiwwwID(ByRef inputdata As String)
        Dim htmltmp As String
        Dim htmldata(10000) As String
        Dim htmldata1(1000) As String
        Dim htmldata3(1000) As String
        Dim loopcnt0 As Short
        Dim cnt1 As Short
        Dim cnt2 As Short

        jgiwwwID = ""
        ' vbTab is handed to fncchardel before the split, so tab-indented tags can still pass the
        ' column-1 prefix test below.
        htmltmp = fncchardel(inputdata, vbTab)

        Call token(htmltmp, vbLf, htmldata, cnt1)

        For loopcnt0 = 1 To cnt1
            If Mid(htmldata(loopcnt0), 1, 15) = "<FRAME name=""CT" Then
                Call token(htmldata(loopcnt0), ";", htmldata1, cnt2)
                Call token(htmldata1(2), """", htmldata3, cnt2)
                jgiwwwID = htmldata3(1)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Looks for attrSrcKey in form lines or top-cell lines. The stored text begins with the name
    ''' attrSrcKey itself, not just its value, and runs up to the closing double quote. If no such
    ''' line has a key, the key read from an earlier page is kept.
    ''' </summary>
    Private Sub subGetAttrSrcKey(ByRef inputdata As String)
        Dim htmldata(10000) As String
        Dim outdata1(1000) As String
        Dim outdata2(1000) As String
        Dim loopcnt As Short
        Dim loopcnt2 As Short
        Dim loopcnt3 As Short
        Dim cnt1 As Short
        Dim cnt2 As Short
        Dim cnt3 As Short
        Dim tmp1 As String
        Dim attrSrcKeytmp As String

        ' The old value is saved so it can be restored at the end when this page carries no key.
        attrSrcKeytmp = attrSrcKey
        attrSrcKey = ""
        tmp1 = fncchardel(inputdata, vbTab)

        Call token(tmp1, vbLf, htmldata, cnt1)

        For loopcnt = 1 To cnt1
            ' Only lines that start with one of these five tag openings are searched. The last
            ' three tests compare upper-cased text, so their case does not matter, while the first
            ' two are case-sensitive.
            If Mid(htmldata(loopcnt), 1, 17) = "<TD valign=""top"">" Or Mid(htmldata(loopcnt), 1, 18) = "<FORM method=""post" Or UCase(Mid(htmldata(loopcnt), 1, 35)) = "<FORM NAME=""ORDERFORM"" METHOD=""POST" Or UCase(Mid(htmldata(loopcnt), 1, 30)) = "<FORM NAME=""FORM"" METHOD=""POST" Or UCase(Mid(htmldata(loopcnt), 1, 44)) = "<FORM NAME=""OPPAYMENTORDERFORM"" METHOD=""POST" Then

                For loopcnt2 = 1 To Len(htmldata(loopcnt))
                    If Mid(htmldata(loopcnt), loopcnt2, 10) = "attrSrcKey" Then
                        ' Each test checks whether a double quote sits right after a fixed-length
                        ' run that starts at "attrSrcKey". For example, a quote 23 characters
                        ' after the name's first letter means the 23 characters before it are
                        ' taken. These fixed lengths are tried before the open scan below.
                        If Mid(htmldata(loopcnt), loopcnt2 + 23, 1) = """" Then    'attrSrcKeyが23桁のケース
                            attrSrcKey = Mid(htmldata(loopcnt), loopcnt2, 23)
                        ElseIf Mid(htmldata(loopcnt), loopcnt2 + NTP_ORG_TIMESTAMP, 1) = """" Then    'attrSrcKeyが26桁のケース
                            attrSrcKey = Mid(htmldata(loopcnt), loopcnt2, NTP_ORG_TIMESTAMP)
                        ElseIf Mid(htmldata(loopcnt), loopcnt2 + 25, 1) = """" Then   'attrSrcKeyが27桁のケース(20100510追加)
                            attrSrcKey = Mid(htmldata(loopcnt), loopcnt2, 25)
                        Else
                            ' Otherwise the quote is searched for up to 200 characters past the
                            ' name. If none is found, the loop ends one past that range and 201
                            ' characters are taken.
                            For loopcnt3 = loopcnt2 To loopcnt2 + 200
                                If Mid(htmldata(loopcnt), loopcnt3, 1) = """" Then  'attrSrcKeyが28桁以上のケース
                                    Exit For
                                Else

                                End If
                            Next
                            attrSrcKey = Mid(htmldata(loopcnt), loopcnt2, loopcnt3 - loopcnt2)
                        End If

                        ' Only the first attrSrcKey on a line is used.
                        Exit For
                    Else

                    End If
                Next
                ' The first line that yields a key ends the search.
                If attrSrcKey <> "" Then
                    Exit For
                End If
            Else

            End If
        Next

        If attrSrcKey = "" Then
            attrSrcKey = attrSrcKeytmp
        Else

        End If

    End Sub

    ''' <summary>
    ''' Collects the characters that follow "encodePrm" plus one more character, up to the next
    ''' "&amp;". It stores them as "encodePrm=" plus that text. Example: "...?encodePrm=Ab3&amp;x=1"
    ''' gives "encodePrm=Ab3".
    ''' </summary>
    Private Sub subGetEncodePrm(ByRef inputdata As String)

        Dim htmldata(10000) As String
        Dim outdata1(1000) As String
        Dim outdata2(1000) As String
        Dim loopcnt As Short
        Dim loopcnt2 As Short
        Dim cnt1 As Short
        Dim cnt2 As Short
        Dim cnt3 As Short
        Dim tmp1 As String

        encodePrm = ""
        tmp1 = fncchardel(inputdata, vbTab)

        Call token(tmp1, vbLf, htmldata, cnt1)

        For loopcnt = 1 To cnt1
            If Mid(htmldata(loopcnt), 1, 17) = "<TD valign=""top"">" Or Mid(htmldata(loopcnt), 1, 18) = "<FORM method=""post" Or UCase(Mid(htmldata(loopcnt), 1, 35)) = "<FORM NAME=""ORDERFORM"" METHOD=""POST" Or UCase(Mid(htmldata(loopcnt), 1, 30)) = "<FORM NAME=""FORM"" METHOD=""POST" Or UCase(Mid(htmldata(loopcnt), 1, 44)) = "<FORM NAME=""OPPAYMENTORDERFORM"" METHOD=""POST" Then

                For loopcnt2 = 1 To Len(htmldata(loopcnt))
                    ' The inner loop does not stop after a hit, so when a line holds encodePrm
                    ' more than once, the last occurrence wins.
                    If Mid(htmldata(loopcnt), loopcnt2, 9) = "encodePrm" Then
                        encodePrm = ""
                        ' Starting at offset 10 skips the nine letters of the name and the
                        ' separator after it. The upper bound stops at the line's last character.
                        For cnt3 = 10 To Len(htmldata(loopcnt)) - loopcnt2
                            If Mid(htmldata(loopcnt), loopcnt2 + cnt3, 1) = "&" Then

                                Exit For
                            Else
                                encodePrm = encodePrm & Mid(htmldata(loopcnt), loopcnt2 + cnt3, 1)
                            End If
                        Next
                    Else

                    End If
                Next

                ' The first qualifying line that yields a value ends the search. A line with an
                ' empty value leaves encodePrm empty and the scan goes on.
                If encodePrm <> "" Then
                    encodePrm = "encodePrm=" & encodePrm

                    Exit For
                End If
            Else

            End If
        Next

    End Sub

    ''' <summary>
    ''' Finds the row of the futures product chosen by meigara_code and returns the first
    ''' double-quoted value in that row's third "&gt;" piece. The codes 1006, 1005, 1007, 1008 and
    ''' 1009 each select a product name. zero counts rows that match both name and month, so
    ''' Futures_Option(0) takes the first such row and Futures_Option(1) the second.
    ''' </summary>
    Private Function fncGetNK225NewOrder(ByRef inputdata As String) As String
        Dim htmldata(1000) As String
        Dim outdata0(100) As String
        Dim outdata1(100) As String
        Dim outdata2(100) As String
        Dim outdata3(100) As String
        Dim loopcnt0 As Short
        Dim loopcnt1 As Short
        Dim cnt0 As Short
        Dim zero As Short
        Dim cnt1 As Short
        Dim cnt2 As Short
        Dim cnt3 As Short
        Dim tmp1 As String
        Dim lTrue As Boolean

        fncGetNK225NewOrder = ""

        zero = 0

        tmp1 = fncchardel(inputdata, vbTab)

        Call token(tmp1, vbLf, htmldata, cnt0)

        For loopcnt0 = 1 To cnt0
            ' These two slots are emptied before each line, so a line with fewer pieces is not
            ' matched on a product name left from an earlier line.
            outdata0(5) = "" : outdata1(1) = ""
            Call token(htmldata(loopcnt0), ">", outdata0, cnt1)

            '20120731コード一覧訂正対応
            '－－－－－－－－－－－－－－－－－－－－－－－－－
            'outdata0(5)は1番目が商品名、12番目が限月になっている。
            Call token(outdata0(5), "<", outdata1, cnt2)
            'outdata0(7)にあった限月情報を、outdata0(6)へ変更。
            'outdata1(1)は12番目の商品名が時差を考慮して表示されている文字列（｜抜き）
            Call token(outdata0(6), "<", outdata3, cnt3)
            '－－－－－－－－－－－－－－－－－－－－－－－－－

            If MonthlyContractMonth = True Then
                ' With MonthlyContractMonth set, every row passes whatever its month.
                lTrue = True
            Else
                ' Otherwise only quarterly months pass, meaning a date whose month is 3, 6, 9 or
                ' 12. For example, 2012/09/14 gives 9 Mod 3 = 0. Text that is not a date fails.
                If IsDate(outdata3(1)) = True Then
                    If CShort(Format(CDate(outdata3(1)), "MM")) Mod 3 = 0 Then
                        lTrue = True
                    Else
                        lTrue = False
                    End If
                Else
                    lTrue = False
                End If
            End If

            If meigara_code.Text = "1006" Then
                If outdata1(1) = "日経２２５先物" And lTrue = True Then
                    ' Example: with Futures_Option(1) checked, the first matching row only raises
                    ' zero from 0 to 1, and the second matching row is returned.
                    If Futures_Option(0).Checked = True And zero = 0 Then
                        Call token(outdata0(3), "<", outdata1, cnt2)
                        Call token(outdata1(2), """", outdata2, cnt3)
                        fncGetNK225NewOrder = outdata2(2)

                        Exit For
                    ElseIf Futures_Option(1).Checked = True And zero = 1 Then
                        Call token(outdata0(3), "<", outdata1, cnt2)
                        Call token(outdata1(2), """", outdata2, cnt3)
                        fncGetNK225NewOrder = outdata2(2)

                        Exit For
                    Else
                        zero = zero + 1

                    End If
                Else

                End If
            ElseIf meigara_code.Text = "1005" Then
                If outdata1(1) = "日経２２５ｍｉｎｉ" And lTrue = True Then
                    If Futures_Option(0).Checked = True And zero = 0 Then
                        Call token(outdata0(3), "<", outdata1, cnt2)
                        Call token(outdata1(2), """", outdata2, cnt3)
                        fncGetNK225NewOrder = outdata2(2)

                        Exit For
                    ElseIf Futures_Option(1).Checked = True And zero = 1 Then
                        Call token(outdata0(3), "<", outdata1, cnt2)
                        Call token(outdata1(2), """", outdata2, cnt3)
                        fncGetNK225NewOrder = outdata2(2)

                        Exit For
                    Else
                        zero = zero + 1

                    End If
                Else

                End If
            ElseIf meigara_code.Text = "1007" Then
                If outdata1(1) = "ＴＯＰＩＸ先物" And lTrue = True Then
                    If Futures_Option(0).Checked = True And zero = 0 Then
                        Call token(outdata0(3), "<", outdata1, cnt2)
                        Call token(outdata1(2), """", outdata2, cnt3)
                        fncGetNK225NewOrder = outdata2(2)

                        Exit For
                    ElseIf Futures_Option(1).Checked = True And zero = 1 Then
                        Call token(outdata0(3), "<", outdata1, cnt2)
                        Call token(outdata1(2), """", outdata2, cnt3)
                        fncGetNK225NewOrder = outdata2(2)

                        Exit For
                    Else
                        zero = zero + 1
                    End If
                Else

                End If
            ElseIf meigara_code.Text = "1008" Then
                If outdata1(1) = "ミニＴＯＰＩＸ" And lTrue = True Then
                    If Futures_Option(0).Checked = True And zero = 0 Then
                        Call token(outdata0(3), "<", outdata1, cnt2)
                        Call token(outdata1(2), """", outdata2, cnt3)
                        fncGetNK225NewOrder = outdata2(2)

                        Exit For
                    ElseIf Futures_Option(1).Checked = True And zero = 1 Then
                        Call token(outdata0(3), "<", outdata1, cnt2)
                        Call token(outdata1(2), """", outdata2, cnt3)
                        fncGetNK225NewOrder = outdata2(2)
                        Exit For
                    Else
                        zero = zero + 1

                    End If
                Else

                End If
            ElseIf meigara_code.Text = "1009" Then
                If outdata1(1) = "マザーズ指数先物" And lTrue = True Then
                    If Futures_Option(0).Checked = True And zero = 0 Then
                        Call token(outdata0(3), "<", outdata1, cnt2)
                        Call token(outdata1(2), """", outdata2, cnt3)
                        fncGetNK225NewOrder = outdata2(2)

                        Exit For
                    ElseIf Futures_Option(1).Checked = True And zero = 1 Then
                        Call token(outdata0(3), "<", outdata1, cnt2)
                        Call token(outdata1(2), """", outdata2, cnt3)
                        fncGetNK225NewOrder = outdata2(2)

                        Exit For
                    Else
                        zero = zero + 1

                    End If
                Else

                End If
            Else
                ' Any code other than the five above is treated like 1005 and matched on the same
                ' product name.
                If outdata1(1) = "日経２２５ｍｉｎｉ" And lTrue = True Then
                    If Futures_Option(0).Checked = True And zero = 0 Then
                        Call token(outdata0(3), "<", outdata1, cnt2)
                        Call token(outdata1(2), """", outdata2, cnt3)
                        fncGetNK225NewOrder = outdata2(2)

                        Exit For
                    ElseIf Futures_Option(1).Checked = True And zero = 1 Then
                        Call token(outdata0(3), "<", outdata1, cnt2)
                        Call token(outdata1(2), """", outdata2, cnt3)
                        fncGetNK225NewOrder = outdata2(2)

                        Exit For
                    Else
                        zero = zero + 1

                    End If
                Else

                End If
            End If

        Next

    End Function

    ''' <summary>
    ''' Returns the option value for a contract month from the productCode select list. It uses id
    ''' productCodeN2F for meigaracode 1006 and productCodeM2F for any other code. With
    ''' MonthlyContractMonth set, Futures_Option(0) takes the option on the select line and
    ''' Futures_Option(1) the option on the next line.
    ''' </summary>
    Private Function fncGetFtProductCode3(ByRef inputdata As String, ByRef meigaracode As String) As String
        Dim htmldata(10000) As String
        Dim outdata0(100) As String
        Dim outdata1(100) As String
        Dim outdata2(100) As String
        Dim loopcnt0 As Integer
        Dim loopcnt1 As Integer
        Dim cnt0 As Short
        Dim cnt1 As Short
        Dim cnt2 As Short
        Dim zero As Integer
        Dim tmp As MatchCollection
        Dim m As Match
        Dim currentPosition As Integer

        fncGetFtProductCode3 = ""

        Call token(inputdata, vbLf, htmldata, cnt0)

        zero = 0

        For loopcnt0 = 1 To cnt0
            '日経２２５先物の場合
            If meigaracode = "1006" Then
                m = Regex.Match(htmldata(loopcnt0), ".*select name=""productCode"".*id=""productCodeN2F""", RegexOptions.IgnoreCase)
                If m.Success Then
                    If MonthlyContractMonth = True Then
                        If Futures_Option(0).Checked = True Then
                            Call token(htmldata(loopcnt0), ">", outdata0, cnt1)
                            Call token(outdata0(2), """", outdata1, cnt2)
                            fncGetFtProductCode3 = outdata1(2)
                        ElseIf Futures_Option(1).Checked = True Then
                            Call token(htmldata(loopcnt0 + 1), ">", outdata0, cnt1)
                            Call token(outdata0(1), """", outdata1, cnt2)
                            fncGetFtProductCode3 = outdata1(2)
                        Else

                        End If

                        Exit For

                    Else
                        ' Without monthly months, up to 21 lines from the select line are read.
                        ' zero counts those whose label before "限" is a date in March, June,
                        ' September or December. Example: for options July, August, September and
                        ' December, September is the first quarterly one (zero = 1, taken for
                        ' Futures_Option(0)) and December the second (zero = 2, taken for
                        ' Futures_Option(1)).
                        currentPosition = 0

                        Do Until currentPosition > 20
                            ' On the select line itself, the first ">" piece is the select tag, so
                            ' the option starts one piece later than on the lines that follow.
                            If currentPosition = 0 Then
                                loopcnt1 = 2
                            Else
                                loopcnt1 = 1
                            End If

                            Call token(htmldata(loopcnt0 + currentPosition), ">", outdata0, cnt1)
                            ' The piece after the option tag is its label, and the text before "限"
                            ' is tested as a date.
                            Call token(outdata0(loopcnt1 + 1), "限", outdata2, cnt2)
                            If IsDate(outdata2(1)) = True Then
                                If CShort(Format(CDate(outdata2(1)), "MM")) Mod 3 = 0 Then
                                    zero = zero + 1

                                Else

                                End If
                            Else

                            End If

                            If Futures_Option(0).Checked = True And zero = 1 Then
                                Call token(htmldata(loopcnt0 + currentPosition), ">", outdata0, cnt1)
                                ' The value is the first double-quoted text inside the option tag.
                                Call token(outdata0(loopcnt1), """", outdata1, cnt2)
                                fncGetFtProductCode3 = outdata1(2)

                                Exit Do
                            ElseIf Futures_Option(1).Checked = True And zero = 2 Then
                                Call token(htmldata(loopcnt0 + currentPosition), ">", outdata0, cnt1)
                                Call token(outdata0(loopcnt1), """", outdata1, cnt2)
                                fncGetFtProductCode3 = outdata1(2)

                                Exit Do
                            Else


                            End If

                            currentPosition = currentPosition + 1
                        Loop

                    End If
                Else

                End If
            Else
                m = Regex.Match(htmldata(loopcnt0), ".*select name=""productCode"".*id=""productCodeM2F""", RegexOptions.IgnoreCase)
                If m.Success Then
                    If MonthlyContractMonth = True Then
                        If Futures_Option(0).Checked = True Then
                            Call token(htmldata(loopcnt0), ">", outdata0, cnt1)
                            Call token(outdata0(2), """", outdata1, cnt2)
                            fncGetFtProductCode3 = outdata1(2)
                        ElseIf Futures_Option(1).Checked = True Then
                            Call token(htmldata(loopcnt0 + 1), ">", outdata0, cnt1)
                            Call token(outdata0(1), """", outdata1, cnt2)
                            fncGetFtProductCode3 = outdata1(2)
                        Else

                        End If

                        Exit For

                    Else
                        currentPosition = 0

                        Do Until currentPosition > 20
                            If currentPosition = 0 Then
                                loopcnt1 = 2
                            Else
                                loopcnt1 = 1
                            End If

                            Call token(htmldata(loopcnt0 + currentPosition), ">", outdata0, cnt1)
                            Call token(outdata0(loopcnt1 + 1), "限", outdata2, cnt2)
                            If IsDate(outdata2(1)) = True Then
                                If CShort(Format(CDate(outdata2(1)), "MM")) Mod 3 = 0 Then
                                    zero = zero + 1

                                Else

                                End If
                            Else

                            End If

                            If Futures_Option(0).Checked = True And zero = 1 Then
                                Call token(htmldata(loopcnt0 + currentPosition), ">", outdata0, cnt1)
                                Call token(outdata0(loopcnt1), """", outdata1, cnt2)
                                fncGetFtProductCode3 = outdata1(2)

                                Exit Do
                            ElseIf Futures_Option(1).Checked = True And zero = 2 Then
                                Call token(htmldata(loopcnt0 + currentPosition), ">", outdata0, cnt1)
                                Call token(outdata0(loopcnt1), """", outdata1, cnt2)
                                fncGetFtProductCode3 = outdata1(2)

                                Exit Do
                            Else


                            End If

                            currentPosition = currentPosition + 1
                        Loop

                    End If
                Else

                End If
            End If

        Next

    End Function

    ''' <summary>
    ''' Finds the first line where 余力 is followed by 必要証拠金 and returns the text of the first tag on
    ''' the line three below it. Example: &lt;td class="n"&gt;1,234,567&lt;/td&gt; splits at "&gt;"
    ''' into the tag and "1,234,567&lt;/td", and cutting that at "&lt;" gives "1,234,567".
    ''' </summary>
    Private Function fncGetFtYoryoku3(ByRef inputdata As String) As String
        Dim htmldata(10000) As String
        Dim outdata0(100) As String
        Dim outdata1(100) As String
        Dim loopcnt0 As Integer
        Dim cnt0 As Short
        Dim cnt1 As Short
        Dim cnt2 As Short
        Dim m As Match

        fncGetFtYoryoku3 = ""

        Call token(inputdata, vbLf, htmldata, cnt0)

        For loopcnt0 = 1 To cnt0
            m = Regex.Match(htmldata(loopcnt0), ".*余力.*必要証拠金.*", RegexOptions.IgnoreCase)
            If m.Success Then
                ' The value is expected exactly three lines below the heading line. The result
                ' stays "" when no line matches.
                Call token(htmldata(loopcnt0 + 3), ">", outdata0, cnt1)
                Call token(outdata0(2), "<", outdata1, cnt2)
                fncGetFtYoryoku3 = outdata1(1)

                Exit For
            End If
        Next

    End Function

#End Region

End Class
