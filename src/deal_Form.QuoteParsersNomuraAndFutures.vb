Option Strict Off
Option Explicit On

Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads a stock quote page line by line, matching each field by the label that begins a row.
    ''' Outputs whose label is not found keep their prior values.
    ''' </summary>
    Private Sub subGetKabuka3s(ByRef inputdata As String, ByRef hajimene As String, ByRef takane As String, ByRef yasune As String, ByRef owarine As String, ByRef dekidaka As String, ByRef zenjitsuhi As String, ByRef infomation As String, ByRef yoryoku As String, ByRef tangenkabu As String, ByRef kabukalow As String, ByRef kabukahigh As String)
        ' row1 holds the page split into lines, and the branches look ahead into it (row1(i + 1)
        ' for most fields, row1(i + 8) for one unit-count layout), so each label row and its value
        ' row are read through this one array.
        Dim row1(10000) As String
        Dim data1(1000) As String
        Dim data2(1000) As String
        Dim data3(1000) As String
        Dim dataCount1 As Short
        Dim dataCount2 As Short
        Dim dataCount3 As Short
        Dim dataCount4 As Short
        '1列ｶｯﾄ
        token(inputdata, vbLf, row1, dataCount1)
        ' Each line is tested against the labels in the order of the ElseIf chain, and at most one
        ' branch runs per line. A page that repeats a label overwrites the earlier value with the
        ' later one, up to the margin-limit row where the loop stops.
        For i As Short = 1 To dataCount1
            '項目分割
            data1(1) = ""
            data1(2) = ""
            data1(3) = ""
            ' As used here, pieces are read from index 1, and the label is piece 2: the text after
            ' the first ">". For example, "<td>現在値</td>" gives "<td", "現在値</td" and "", so piece 2
            ' starts with 現在値.
            token(row1(i), ">", data1, dataCount2)
            If Mid(data1(2), 1, 3) = "現在値" Then
                '終値
                token(row1(i + 1), ">", data1, dataCount2)
                token(data1(3), "<", data2, dataCount3)
                ' The value comes from the next line: piece 3 of its ">" split, cut at "<". For
                ' example, "<td><b>1,234</b></td>" gives piece 3 "1,234</b", and this leaves
                ' "1,234". The last price and the change are stored as found, and only volume is
                ' passed through spacealldel.
                owarine = data2(1)
            ElseIf Mid(data1(2), 1, 3) = "前日比" Then
                '前日比
                token(row1(i + 1), ">", data1, dataCount2)
                token(data1(3), "<", data2, dataCount3)
                zenjitsuhi = data2(1)
            ElseIf Mid(data1(2), 1, 3) = "出来高" Then
                '出来高
                token(row1(i + 1), ">", data1, dataCount2)
                token(data1(3), "<", data2, dataCount3)
                dekidaka = spacealldel(data2(1))
            ElseIf Mid(data1(2), 1, 2) = "始値" Then
                '始値
                token(row1(i + 1), ">", data1, dataCount2)
                ' Open, high and low are cut at "(" rather than "<", unlike the rows above.
                token(data1(3), "(", data2, dataCount3)
                ' Only the text before the first "(" in piece 3 of the next line is kept, and then
                ' it goes through spacealldel.
                hajimene = spacealldel(data2(1))
            ElseIf Mid(data1(2), 1, 2) = "高値" Then
                '高値
                token(row1(i + 1), ">", data1, dataCount2)
                token(data1(3), "(", data2, dataCount3)
                takane = spacealldel(data2(1))
            ElseIf Mid(data1(2), 1, 2) = "安値" Then
                '安値
                token(row1(i + 1), ">", data1, dataCount2)
                token(data1(3), "(", data2, dataCount3)
                yasune = spacealldel(data2(1))
            ElseIf Mid(data1(2), 1, 6) = "数量</td" Then
                '単元株数
                token(row1(i + 8), "/", data1, dataCount2)
                token(data1(2), "：", data2, dataCount3)
                token(data2(2), "&", data3, dataCount4)
                tangenkabu = data3(1)
            ElseIf Mid(spacealldel(Mid(data1(2), 1, 5)), 1, 4) = "(単元：" Then
                '単元株数
                token(data1(2), "：", data2, dataCount3)
                ' Here the unit label is in this line's own piece 2, so no lookahead is needed.
                ' Its first five characters go through spacealldel before the first four are
                ' compared, and then the same colon and "&" cuts as above give the count.
                token(data2(2), "&", data3, dataCount4)
                tangenkabu = data3(1)
            ElseIf Mid(spacealldel(Mid(data1(3), 1, 5)), 1, 4) = "(単元:" Then
                '単元株数
                token(data1(3), ":", data2, dataCount3)
                ' This variant finds the label in piece 3 and splits at the ASCII colon instead of
                ' the full-width one.
                token(data2(2), "&", data3, dataCount4)
                tangenkabu = data3(1)
            ElseIf Mid(data1(3), 1, 6) = "(制限値幅：" Then
                '値幅制限
                token((Mid(data1(3), 7, Len(data1(3)) - 6)), ")", data2, dataCount3)
                ' Mid from character 7 drops the six-character label. The rest, up to ")", is
                ' split at "～", and "円" is removed from each side. For example,
                ' "(制限値幅：900円～1,100円)" becomes "900円～1,100円", which gives low "900" and high
                ' "1,100".
                token(data2(1), "～", data3, dataCount4)
                kabukalow = fncchardel(data3(1), "円")
                kabukahigh = fncchardel(data3(2), "円")
            ElseIf Mid(data1(2), 1, 5) = "買付限度額" Then
                ' The value line is split on ">" again, but here the figure is taken from piece 2,
                ' not piece 3 as in the price rows.
                token(row1(i + 1), ">", data1, dataCount2)
                ' Buying power is the text before the first "&" in the second ">" piece of the
                ' next row.
                token(data1(2), "&", data2, dataCount3)
                ' Both limit branches clear infomation whenever their label is found, whichever
                ' option is selected.
                infomation = ""
                '買付限度額（本現物）
                If Deal_Option(0).Checked = True Then
                    ' When Deal_Option(0) is not checked, this row leaves yoryoku untouched, so
                    ' only the margin-limit row below can set it.
                    yoryoku = data2(1)
                Else
                End If
            ElseIf Mid(data1(2), 1, 6) = "信用建限度額" Then
                token(row1(i + 1), ">", data1, dataCount2)
                token(data1(2), "&", data2, dataCount3)
                infomation = ""
                ' When Deal_Option(0) is checked, the margin row only clears infomation and ends
                ' the scan. Any yoryoku set from an earlier cash-limit row is kept.
                If Deal_Option(0).Checked = True Then
                Else
                    yoryoku = data2(1)
                End If
                ' Scanning stops at the margin limit row. Any label that comes after it on the
                ' page is never read, and the cash limit only counts if its row comes first.
                Exit For
            End If
        Next
    End Sub
    '板情報をとる

    Private Sub subGetIta1f(ByRef inputdata As String, ByRef kehaine2 As String, ByRef kehaidekidaka2 As String, ByRef kehaine3 As String, ByRef kehaidekidaka3 As String, ByRef kehaine4 As String, ByRef kehaidekidaka4 As String, ByRef kehaine5 As String, ByRef kehaidekidaka5 As String, ByRef kehaine6 As String, ByRef kehaidekidaka6 As String, ByRef kehaine7 As String, ByRef kehaidekidaka7 As String)
        ' The pattern is built and compiled on every call and applied once to the whole input.
        ' Each level is lazily split at the first "/" and ends at the next "<br>". For example,
        ' "1,234/500<br>" gives price "1,234" and quantity "500".
        Dim aPattern As String
        ' Only kehaine2 to kehaine7 are returned: the three rows after the seventh sell row and
        ' the three rows after "買:". The other named groups only fix those positions. Without all
        ' twenty level rows the match fails and every output keeps its prior value.
        aPattern = ".*?売:<br>" & _
                   "(?<urikehained1>.*?)/(?<urikehaidekidakad1>.*?)<br>" & _
                   "(?<urikehained2>.*?)/(?<urikehaidekidakad2>.*?)<br>" & _
                   "(?<urikehained3>.*?)/(?<urikehaidekidakad3>.*?)<br>" & _
                   "(?<urikehained4>.*?)/(?<urikehaidekidakad4>.*?)<br>" & _
                   "(?<urikehained5>.*?)/(?<urikehaidekidakad5>.*?)<br>" & _
                   "(?<urikehained6>.*?)/(?<urikehaidekidakad6>.*?)<br>" & _
                   "(?<urikehained7>.*?)/(?<urikehaidekidakad7>.*?)<br>" & _
                   "(?<kehaine2>.*?)/(?<kehaidekidaka2>.*?)<br>" & _
                   "(?<kehaine3>.*?)/(?<kehaidekidaka3>.*?)<br>" & _
                   "(?<kehaine4>.*?)/(?<kehaidekidaka4>.*?)<br>" & _
                   ".*?買:<br>" & _
                   "(?<kehaine5>.*?)/(?<kehaidekidaka5>.*?)<br>" & _
                   "(?<kehaine6>.*?)/(?<kehaidekidaka6>.*?)<br>" & _
                   "(?<kehaine7>.*?)/(?<kehaidekidaka7>.*?)<br>" & _
                   "(?<kaikehained1>.*?)/(?<kaikehaidekidakad1>.*?)<br>" & _
                   "(?<kaikehained2>.*?)/(?<kaikehaidekidakad2>.*?)<br>" & _
                   "(?<kaikehained3>.*?)/(?<kaikehaidekidakad3>.*?)<br>" & _
                   "(?<kaikehained4>.*?)/(?<kaikehaidekidakad4>.*?)<br>" & _
                   "(?<kaikehained5>.*?)/(?<kaikehaidekidakad5>.*?)<br>" & _
                   "(?<kaikehained6>.*?)/(?<kaikehaidekidakad6>.*?)<br>" & _
                   "(?<kaikehained7>.*?)/(?<kaikehaidekidakad7>.*?)<br>"
        ' Singleline lets "." cross line breaks, so the gaps before "売:" and "買:" and inside each
        ' level can span lines. IgnoreCase lets the labels and "<br>" match in either case.
        Dim aReg As New System.Text.RegularExpressions.Regex( _
                        aPattern, _
                        System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
                        System.Text.RegularExpressions.RegexOptions.Singleline)
        '板情報
        Dim m As System.Text.RegularExpressions.Match = aReg.Match(inputdata)
        ' On failure no output is assigned, so the caller's previous board values remain.
        If (m.Success) Then
            kehaine2 = m.Groups("kehaine2").Value
            kehaidekidaka2 = m.Groups("kehaidekidaka2").Value
            kehaine3 = m.Groups("kehaine3").Value
            kehaidekidaka3 = m.Groups("kehaidekidaka3").Value
            kehaine4 = m.Groups("kehaine4").Value
            kehaidekidaka4 = m.Groups("kehaidekidaka4").Value
            kehaine5 = m.Groups("kehaine5").Value
            kehaidekidaka5 = m.Groups("kehaidekidaka5").Value
            kehaine6 = m.Groups("kehaine6").Value
            kehaidekidaka6 = m.Groups("kehaidekidaka6").Value
            kehaine7 = m.Groups("kehaine7").Value
            kehaidekidaka7 = m.Groups("kehaidekidaka7").Value
            ' Non-numeric text is blanked; numbers are rounded to whole units with thousands
            ' grouping.
            If IsNumeric(kehaine2) = True Then
                ' IsNumeric accepts text that already has thousands separators, and CSng parses
                ' it. For example, "1234.6" becomes 1,235 after rounding, and text such as "---"
                ' becomes empty.
                kehaine2 = Format(CSng(kehaine2), "#,0.")
            Else
                kehaine2 = ""
            End If
            If IsNumeric(kehaidekidaka2) = True Then
                kehaidekidaka2 = Format(CSng(kehaidekidaka2), "#,0.")
            Else
                kehaidekidaka2 = ""
            End If
            If IsNumeric(kehaine3) = True Then
                kehaine3 = Format(CSng(kehaine3), "#,0.")
            Else
                kehaine3 = ""
            End If
            If IsNumeric(kehaidekidaka3) = True Then
                kehaidekidaka3 = Format(CSng(kehaidekidaka3), "#,0.")
            Else
                kehaidekidaka3 = ""
            End If
            If IsNumeric(kehaine4) = True Then
                kehaine4 = Format(CSng(kehaine4), "#,0.")
            Else
                kehaine4 = ""
            End If
            If IsNumeric(kehaidekidaka4) = True Then
                kehaidekidaka4 = Format(CSng(kehaidekidaka4), "#,0.")
            Else
                kehaidekidaka4 = ""
            End If
            If IsNumeric(kehaine5) = True Then
                kehaine5 = Format(CSng(kehaine5), "#,0.")
            Else
                kehaine5 = ""
            End If
            If IsNumeric(kehaidekidaka5) = True Then
                kehaidekidaka5 = Format(CSng(kehaidekidaka5), "#,0.")
            Else
                kehaidekidaka5 = ""
            End If
            If IsNumeric(kehaine6) = True Then
                kehaine6 = Format(CSng(kehaine6), "#,0.")
            Else
                kehaine6 = ""
            End If
            If IsNumeric(kehaidekidaka6) = True Then
                kehaidekidaka6 = Format(CSng(kehaidekidaka6), "#,0.")
            Else
                kehaidekidaka6 = ""
            End If
            If IsNumeric(kehaine7) = True Then
                kehaine7 = Format(CSng(kehaine7), "#,0.")
            Else
                kehaine7 = ""
            End If
            If IsNumeric(kehaidekidaka7) = True Then
                kehaidekidaka7 = Format(CSng(kehaidekidaka7), "#,0.")
            Else
                kehaidekidaka7 = ""
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' This method fills a futures or index quote from one page and returns the captured text raw
    ''' for every quote field. Only the price-limit pair below is reformatted as a number. For
    ''' example, "始:12,345円" yields hajimene "12,345".
    ''' </summary>
    Private Sub subGetKabuka1f(ByRef inputdata As String, ByRef month As String, ByRef hajimene As String, ByRef takane As String, ByRef yasune As String, ByRef owarine As String, ByRef dekidaka As String, ByRef zenjitsuhi As String, ByRef urikehaine As String, ByRef kaikehaine As String, ByRef lastdata As String, ByRef kabukalow As String, ByRef kabukahigh As String)
        ' Four layouts are tried in order and the first match wins. If none match, the quote
        ' outputs keep their prior values. Greedy ".*" before each label makes the match use the
        ' last occurrence that still lets the remaining labels follow.
        Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(inputdata, "日経.*-(?<month>.*?)<.*現.*font>(?<owarine>.*?)\(.*比.*>(?<zenjitsuhi>.*?)円.*出:(?<dekidaka>.*?)枚.*始:(?<hajimene>.*?)円.*高:(?<takane>.*?)円.*安:(?<yasune>.*?)円.*売:(?<urikehaine>.*?)円.*買:(?<kaikehaine>.*?)円.*取引最終日:(?<lastdata>.*?)<", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        ' All ten named groups are assigned together, so a successful layout never leaves some
        ' quote fields from an earlier call and others from this one.
        If (m.Success) Then
            month = m.Result("${month}")
            owarine = m.Result("${owarine}")
            zenjitsuhi = m.Result("${zenjitsuhi}")
            dekidaka = m.Result("${dekidaka}")
            hajimene = m.Result("${hajimene}")
            takane = m.Result("${takane}")
            yasune = m.Result("${yasune}")
            urikehaine = m.Result("${urikehaine}")
            kaikehaine = m.Result("${kaikehaine}")
            lastdata = m.Result("${lastdata}")
        Else
            ' Differs from the first pattern only in reading the change straight after "比:"
            ' instead of after a ">".
            m = System.Text.RegularExpressions.Regex.Match(inputdata, "日経.*-(?<month>.*?)<.*現.*font>(?<owarine>.*?)\(.*比:(?<zenjitsuhi>.*?)円.*出:(?<dekidaka>.*?)枚.*始:(?<hajimene>.*?)円.*高:(?<takane>.*?)円.*安:(?<yasune>.*?)円.*売:(?<urikehaine>.*?)円.*買:(?<kaikehaine>.*?)円.*取引最終日:(?<lastdata>.*?)<", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
            ' This pattern is tried only when the first one fails.
            If (m.Success) Then
                month = m.Result("${month}")
                owarine = m.Result("${owarine}")
                zenjitsuhi = m.Result("${zenjitsuhi}")
                dekidaka = m.Result("${dekidaka}")
                hajimene = m.Result("${hajimene}")
                takane = m.Result("${takane}")
                yasune = m.Result("${yasune}")
                urikehaine = m.Result("${urikehaine}")
                kaikehaine = m.Result("${kaikehaine}")
                lastdata = m.Result("${lastdata}")
            Else
                ' Plain-text layout: the last price follows "現:" and ends at "円" rather than
                ' following a font tag.
                m = System.Text.RegularExpressions.Regex.Match(inputdata, "日経.*-(?<month>.*?)<br>.*現:(?<owarine>.*?)円.*比:(?<zenjitsuhi>.*?)円.*出:(?<dekidaka>.*?)枚.*始:(?<hajimene>.*?)円.*高:(?<takane>.*?)円.*安:(?<yasune>.*?)円.*売:(?<urikehaine>.*?)円.*買:(?<kaikehaine>.*?)円.*取引最終日:(?<lastdata>.*?)<", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
                ' The third layout also needs "<br>" right after the month, not just any "<".
                If (m.Success) Then
                    month = m.Result("${month}")
                    owarine = m.Result("${owarine}")
                    zenjitsuhi = m.Result("${zenjitsuhi}")
                    dekidaka = m.Result("${dekidaka}")
                    hajimene = m.Result("${hajimene}")
                    takane = m.Result("${takane}")
                    yasune = m.Result("${yasune}")
                    urikehaine = m.Result("${urikehaine}")
                    kaikehaine = m.Result("${kaikehaine}")
                    lastdata = m.Result("${lastdata}")
                Else
                    ' Same fields for the Mothers index, with values in "pt" instead of "円".
                    m = System.Text.RegularExpressions.Regex.Match(inputdata, "マザーズ.*-(?<month>.*?)<br>.*現:(?<owarine>.*?)pt.*比:(?<zenjitsuhi>.*?)pt.*出:(?<dekidaka>.*?)枚.*始:(?<hajimene>.*?)pt.*高:(?<takane>.*?)pt.*安:(?<yasune>.*?)pt.*売:(?<urikehaine>.*?)pt.*買:(?<kaikehaine>.*?)pt.*取引最終日:(?<lastdata>.*?)<", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
                    ' This is the last fallback. Because the earlier patterns all require "日経", an
                    ' index page without that text can only match here.
                    If (m.Success) Then
                        month = m.Result("${month}")
                        owarine = m.Result("${owarine}")
                        zenjitsuhi = m.Result("${zenjitsuhi}")
                        dekidaka = m.Result("${dekidaka}")
                        hajimene = m.Result("${hajimene}")
                        takane = m.Result("${takane}")
                        yasune = m.Result("${yasune}")
                        urikehaine = m.Result("${urikehaine}")
                        kaikehaine = m.Result("${kaikehaine}")
                        lastdata = m.Result("${lastdata}")
                    Else
                    End If
                End If
            End If
        End If
        '値幅制限
        m = System.Text.RegularExpressions.Regex.Match(inputdata, "値幅制限:.*>(?<kabukalow>.*?)円～(?<kabukahigh>.*?)円", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        ' The price limit is matched on its own, after the quote layouts and whatever they found,
        ' so it can succeed even when no quote pattern matched. Greedy ".*>" puts the low value
        ' after the last ">" that still lets a "円～…円" pair follow.
        If (m.Success) Then
            kabukalow = m.Result("${kabukalow}")
            ' Non-numeric captures are kept as raw text here, unlike subGetIta1f, which blanks
            ' them. For example, "1000" becomes "1,000".
            If IsNumeric(kabukalow) = True Then
                kabukalow = Format(CSng(kabukalow), "#,0.")
            Else
            End If
            kabukahigh = m.Result("${kabukahigh}")
            If IsNumeric(kabukahigh) = True Then
                kabukahigh = Format(CSng(kabukahigh), "#,0.")
            Else
            End If
        Else
            ' The "pt" form is tried only when no "円" range is found, which matches the index
            ' layout above.
            m = System.Text.RegularExpressions.Regex.Match(inputdata, "値幅制限:.*>(?<kabukalow>.*?)pt～(?<kabukahigh>.*?)pt", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
            If (m.Success) Then
                kabukalow = m.Result("${kabukalow}")
                If IsNumeric(kabukalow) = True Then
                    kabukalow = Format(CSng(kabukalow), "#,0.")
                Else
                End If
                kabukahigh = m.Result("${kabukahigh}")
                If IsNumeric(kabukahigh) = True Then
                    kabukahigh = Format(CSng(kabukahigh), "#,0.")
                Else
                End If
            Else
            End If
        End If
    End Sub
    '余力の取得
    Private Sub subGetyoryoku1f(ByRef inputdata As String, ByRef yoryoku As String)
        Dim data4(100) As String
        ' The lazy ".*?>" takes the first tag end after the label, and the value runs to the first
        ' "円</div>". CR, LF and tab are stripped from it. On no match yoryoku is unchanged.
        Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(inputdata, "受入証拠金:<br>.*?>(?<yoryoku>.*?)円</div>", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        ' The captured value keeps any other characters, such as commas and spaces. Only CR, LF
        ' and tab are removed, one character at a time through the nested calls.
        If (m.Success) Then
            yoryoku = fncchardel(fncchardel(fncchardel(m.Result("${yoryoku}"), Chr(13)), Chr(10)), Chr(9))
        Else
        End If
    End Sub

    ''' <summary>
    ''' The input is first converted by fncFromHtmlToText, then cut at every double quote, and eight
    ''' fields are read by fixed piece number. No label is checked, so each output is whatever text
    ''' sits at its slot.
    ''' </summary>
    Private Sub subGetKabuka3f(ByRef inputdata As String, ByRef hajimene As String, ByRef takane As String, ByRef yasune As String, ByRef owarine As String, ByRef dekidaka As String, ByRef zenjitsuowarine As String, ByRef urikehaine As String, ByRef kaikehaine As String)
        Dim d As String
        Dim row1(100) As String
        Dim dataCount2 As Short
        ' The quote characters counted below are those in the converted text, so the slot numbers
        ' depend on this conversion running first.
        d = fncFromHtmlToText(inputdata)
        ' Every index below is even, so, with pieces numbered from 1, each value is text that sat
        ' inside a pair of double quotes. The positions are fixed, so any change in the page's
        ' quoting shifts every field.
        token(d, """", row1, dataCount2)
        '終値
        owarine = row1(4)
        '出来高
        dekidaka = row1(12)
        ' The buy quote is read before the sell quote (slot 16, then 20). From the high price on,
        ' the fields are eight slots apart, and the pieces between them are never read.
        kaikehaine = row1(16)
        urikehaine = row1(20)
        '高値
        takane = row1(24)
        '安値
        yasune = row1(32)
        '始値
        hajimene = row1(40)
        '前日終値
        zenjitsuowarine = row1(48)
    End Sub

End Class
