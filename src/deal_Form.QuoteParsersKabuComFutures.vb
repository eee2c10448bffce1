' Pulls quote figures out of page text with regular expressions and asks the user for a
' multi-system number taken from files in apppath. The three parsers take the page as a string and
' hand results back through ByRef parameters. Each builds one lazy pattern with Singleline and
' IgnoreCase, picked by Login4mobile, the contract code, or both. Outputs are written only when
' the whole pattern matches, so on a miss the caller's earlier values stay as they were. Captured
' text goes through nested fncchardel calls, once per character that should be dropped.
' fncGetMultisystemId works apart from the parsers and reads only file names.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Runs two separate matches on inputdata. The first fills yoryoku. The second fills the price
    ''' block and depends on meigaracode. Either match can succeed without the other, so yoryoku can
    ''' be updated while the price fields keep their old values, or the other way round.
    ''' </summary>
    Private Sub subGetKabuka4f(ByRef inputdata As String, ByRef hajimene As String, ByRef takane As String, ByRef yasune As String, ByRef owarine As String, ByRef dekidaka As String, ByRef zenjitsuhi As String, ByRef urikehaine As String, ByRef urikehaidekidaka As String, ByRef kaikehaine As String, ByRef kaikehaidekidaka As String, ByRef yoryoku As String, ByRef tangenkabu As String, ByRef kabukalow As String, ByRef kabukahigh As String, ByRef meigaracode As String)
        Dim reg As System.Text.RegularExpressions.Regex
        Dim mc As System.Text.RegularExpressions.Match
        Dim Login4mobile_regex As String
        Dim kabukahigh_regex As String
        If Login4mobile = True Then
            Login4mobile_regex = "新規建玉可能額.*?\;(?<yoryoku>.*?)円"
        Else
            Login4mobile_regex = "新規建玉可能額.*?\;(?<yoryoku>.*?)円"
        End If
        ' With Singleline, "." also matches line breaks, so the lazy .*? can cross HTML lines
        ' between the label and the amount that ends in 円.
        reg = New System.Text.RegularExpressions.Regex(Login4mobile_regex, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        mc = reg.Match(inputdata)
        If mc.Success = True Then
            ' A numeric capture is reformatted with group separators, so "1234567" becomes
            ' "1,234,567". Any other capture is kept as text with line breaks, tabs and both
            ' half-width and full-width spaces removed.
            If IsNumeric(mc.Groups("yoryoku").Value) = True Then
                yoryoku = Format(CLng(mc.Groups("yoryoku").Value), "#,0.")
            Else
                '■全半角スペースを除去する
                yoryoku = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(mc.Groups("yoryoku").Value, vbCr), vbLf), vbTab), " "), "　")
            End If
        Else
        End If

        ' Codes "1005" and "1006" use patterns whose price limits end in 円. Every other code falls
        ' to the branch that expects the full-width Ｐ.
        If meigaracode = "1005" Or meigaracode = "1006" Then

            ' The mobile layout finds each value after a <font color> tag. The other layout uses
            ' element markers such as _CurrentPrice and _Change. The rest of the pattern is the
            ' same in both.
            If Login4mobile = True Then
                kabukahigh_regex = "単位：(?<tangenkabu>.*?)枚.*?制限値幅.*?>.*?：(?<kabukalow>.*?)円～(?<kabukahigh>.*?)円.*?現値.*?<font color.*?>(?<owarine>.*?)<.*?\].*?<font color.*?>(?<zenjitsuhi>.*?)<.*?売買高.*?<font color.*?>(?<dekidaka>.*?)<.*?始値.*?<font color.*?>(?<hajimene>.*?)<.*?高値.*?<font color.*?>(?<takane>.*?)<.*?安値.*?<font color.*?>(?<yasune>.*?)<.*?売気</td>.*?>(?<urikehaine>.*?)<.*?\[(?<urikehaidekidaka>.*?)\].*?買気</td>.*?>(?<kaikehaine>.*?)<.*?\[(?<kaikehaidekidaka>.*?)\]"
            Else
                kabukahigh_regex = "単位：(?<tangenkabu>.*?)枚.*?制限値幅.*?>.*?：(?<kabukalow>.*?)円～(?<kabukahigh>.*?)円.*?現値.*?_CurrentPrice.*?>(?<owarine>.*?)<.*?\].*?_Change.*?>(?<zenjitsuhi>.*?)<.*?売買高.*?_TradingVolume.*?>(?<dekidaka>.*?)<.*?始値.*?_OpeningPrice.*?>(?<hajimene>.*?)<.*?高値.*?_HighPrice.*?>(?<takane>.*?)<.*?安値.*?_LowPrice.*?>(?<yasune>.*?)<.*?売気</td>.*?>(?<urikehaine>.*?)<.*?\[(?<urikehaidekidaka>.*?)\].*?買気</td>.*?>(?<kaikehaine>.*?)<.*?\[(?<kaikehaidekidaka>.*?)\]"
            End If
            reg = New System.Text.RegularExpressions.Regex(kabukahigh_regex, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
            mc = reg.Match(inputdata)

            ' All fifteen groups come from one match. If any label in the chain is missing,
            ' nothing in this block is assigned.
            If mc.Success = True Then
                '株価等の取得
                If IsNumeric(mc.Groups("owarine").Value) Then
                    owarine = Format(CLng(mc.Groups("owarine").Value), "#,0.")
                Else
                    '■全半角スペースを除去する
                    owarine = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(mc.Groups("owarine").Value, vbCr), vbLf), vbTab), " "), "　")
                End If
                ' zenjitsuhi keeps its spaces in this branch, unlike owarine and tangenkabu, which
                ' also have half-width and full-width spaces stripped.
                zenjitsuhi = fncchardel(fncchardel(fncchardel(mc.Groups("zenjitsuhi").Value, vbCr), vbLf), vbTab)
                dekidaka = fncchardel(fncchardel(fncchardel(mc.Groups("dekidaka").Value, vbCr), vbLf), vbTab)

                urikehaine = fncchardel(fncchardel(fncchardel(mc.Groups("urikehaine").Value, vbCr), vbLf), vbTab)
                urikehaidekidaka = fncchardel(fncchardel(fncchardel(mc.Groups("urikehaidekidaka").Value, vbCr), vbLf), vbTab)
                kaikehaine = fncchardel(fncchardel(fncchardel(mc.Groups("kaikehaine").Value, vbCr), vbLf), vbTab)
                kaikehaidekidaka = fncchardel(fncchardel(fncchardel(mc.Groups("kaikehaidekidaka").Value, vbCr), vbLf), vbTab)

                hajimene = fncchardel(fncchardel(fncchardel(mc.Groups("hajimene").Value, vbCr), vbLf), vbTab)
                takane = fncchardel(fncchardel(fncchardel(mc.Groups("takane").Value, vbCr), vbLf), vbTab)
                yasune = fncchardel(fncchardel(fncchardel(mc.Groups("yasune").Value, vbCr), vbLf), vbTab)

                ' The unit count is captured from the text between 単位： and 枚, with all whitespace
                ' kinds removed.
                tangenkabu = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(mc.Groups("tangenkabu").Value, vbCr), vbLf), vbTab), " "), "　")

                ' Unlike owarine, a non-numeric limit is returned exactly as captured, with no
                ' whitespace stripping.
                If IsNumeric(mc.Groups("kabukalow").Value) Then
                    kabukalow = Format(CLng(mc.Groups("kabukalow").Value), "#,0.")
                Else
                    kabukalow = mc.Groups("kabukalow").Value
                End If
                If IsNumeric(mc.Groups("kabukahigh").Value) Then
                    kabukahigh = Format(CLng(mc.Groups("kabukahigh").Value), "#,0.")
                Else
                    kabukahigh = mc.Groups("kabukahigh").Value
                End If
            Else
            End If
        Else

            ' This branch covers every code other than 1005 and 1006. The limit range is bracketed
            ' by the full-width Ｐ instead of 円.
            If Login4mobile = True Then
                kabukahigh_regex = "単位：(?<tangenkabu>.*?)枚.*?制限値幅.*?>.*?：(?<kabukalow>.*?)Ｐ～(?<kabukahigh>.*?)Ｐ.*?現値.*?<font color.*?>(?<owarine>.*?)<.*?\].*?<font color.*?>(?<zenjitsuhi>.*?)<.*?売買高.*?<font color.*?>(?<dekidaka>.*?)<.*?始値.*?<font color.*?>(?<hajimene>.*?)<.*?高値.*?<font color.*?>(?<takane>.*?)<.*?安値.*?<font color.*?>(?<yasune>.*?)<.*?売気</td>.*?>(?<urikehaine>.*?)<.*?\[(?<urikehaidekidaka>.*?)\].*?買気</td>.*?>(?<kaikehaine>.*?)<.*?\[(?<kaikehaidekidaka>.*?)\]"

            Else
                ' In the non-mobile layout, the sell and buy quotes are found through the
                ' _AskPrice and _BitPrice markers rather than through the closing </td> after 売気
                ' and 買気.
                kabukahigh_regex = "単位：(?<tangenkabu>.*?)枚.*?制限値幅.*?>.*?：(?<kabukalow>.*?)Ｐ～(?<kabukahigh>.*?)Ｐ.*?現値.*?_CurrentPrice.*?>(?<owarine>.*?)<.*?\].*?_Change.*?>(?<zenjitsuhi>.*?)<.*?売買高.*?_TradingVolume.*?>(?<dekidaka>.*?)<.*?始値.*?_OpeningPrice.*?>(?<hajimene>.*?)<.*?高値.*?_HighPrice.*?>(?<takane>.*?)<.*?安値.*?_LowPrice.*?>(?<yasune>.*?)<.*?売気.*?_AskPrice.*?>(?<urikehaine>.*?)<.*?\[(?<urikehaidekidaka>.*?)\].*?買気.*?_BitPrice.*?>(?<kaikehaine>.*?)<.*?\[(?<kaikehaidekidaka>.*?)\]"

            End If
            reg = New System.Text.RegularExpressions.Regex(kabukahigh_regex, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
            mc = reg.Match(inputdata)

            ' No number formatting is done in this branch. owarine, zenjitsuhi, tangenkabu and
            ' both limits lose all whitespace kinds, while the remaining fields lose only CR, LF
            ' and tab.
            If mc.Success = True Then
                '株価等の取得
                owarine = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(mc.Groups("owarine").Value, vbCr), vbLf), vbTab), " "), "　")
                zenjitsuhi = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(mc.Groups("zenjitsuhi").Value, vbCr), vbLf), vbTab), " "), "　")
                dekidaka = fncchardel(fncchardel(fncchardel(mc.Groups("dekidaka").Value, vbCr), vbLf), vbTab)

                urikehaine = fncchardel(fncchardel(fncchardel(mc.Groups("urikehaine").Value, vbCr), vbLf), vbTab)
                urikehaidekidaka = fncchardel(fncchardel(fncchardel(mc.Groups("urikehaidekidaka").Value, vbCr), vbLf), vbTab)
                kaikehaine = fncchardel(fncchardel(fncchardel(mc.Groups("kaikehaine").Value, vbCr), vbLf), vbTab)
                kaikehaidekidaka = fncchardel(fncchardel(fncchardel(mc.Groups("kaikehaidekidaka").Value, vbCr), vbLf), vbTab)

                hajimene = fncchardel(fncchardel(fncchardel(mc.Groups("hajimene").Value, vbCr), vbLf), vbTab)
                takane = fncchardel(fncchardel(fncchardel(mc.Groups("takane").Value, vbCr), vbLf), vbTab)
                yasune = fncchardel(fncchardel(fncchardel(mc.Groups("yasune").Value, vbCr), vbLf), vbTab)

                tangenkabu = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(mc.Groups("tangenkabu").Value, vbCr), vbLf), vbTab), " "), "　")
                kabukalow = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(mc.Groups("kabukalow").Value, vbCr), vbLf), vbTab), " "), "　")
                kabukahigh = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(mc.Groups("kabukahigh").Value, vbCr), vbLf), vbTab), " "), "　")

            Else
            End If

        End If

    End Sub
    ''' <summary>
    ''' Reads the contract code from the meigara_code2 text box, not from a parameter. Only codes
    ''' 1005–1009 are handled, and for any other code every ByRef output is left untouched.
    ''' </summary>
    Private Sub subGetKabuka4m2(ByRef inputdata As String, ByRef hajimene As String, ByRef takane As String, ByRef yasune As String, ByRef owarine As String, ByRef dekidaka As String, ByRef zenjitsuhi As String, ByRef urikehaine As String, ByRef urikehaidekidaka As String, ByRef kaikehaine As String, ByRef kaikehaidekidaka As String, ByRef yoryoku As String, ByRef tangenkabu As String, ByRef kabukalow As String, ByRef kabukahigh As String)
        Dim reg As System.Text.RegularExpressions.Regex
        Dim mc As System.Text.RegularExpressions.Match

        Dim Login4mobile_regex As String
        Login4mobile_regex = ""
        reg = New System.Text.RegularExpressions.Regex(Login4mobile_regex, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)

        If meigara_code2.Text = "1005" Or meigara_code2.Text = "1006" Then
            ' The loose SIZE.*?2.*?> steps tolerate variations in the font tag. The fourth SIZE
            ' cell is skipped without a capture, so dekidaka is taken from the fifth SIZE cell
            ' after 買気配.
            Login4mobile_regex = "買気配.*?SIZE.*?2.*?>(?<owarine>.*?)<.*?SIZE.*?2.*?>(?<zenjitsuhi>.*?)<.*?SIZE.*?2.*?>.*?SIZE.*?2.*?>(?<dekidaka>.*?)<.*?SIZE.*?2.*?>(?<urikehaine>.*?)<.*?\[(?<urikehaidekidaka>.*?)\].*?SIZE.*?2.*?>(?<kaikehaine>.*?)<.*?\[(?<kaikehaidekidaka>.*?)\].*?安値.*?SIZE.*?2.*?>(?<hajimene>.*?)<.*?SIZE.*?2.*?>(?<takane>.*?)<.*?SIZE.*?2.*?>(?<yasune>.*?)<.*?制限値幅：(?<kabukalow>.*?)円.*?～(?<kabukahigh>.*?)円"

            reg = New System.Text.RegularExpressions.Regex(Login4mobile_regex, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
            mc = reg.Match(inputdata)

            ' On a match, yoryoku and tangenkabu are cleared to empty, because this page layout
            ' supplies neither value.
            If mc.Success = True Then
                yoryoku = ""

                owarine = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(mc.Groups("owarine").Value, vbCr), vbLf), vbTab), " "), "　")
                zenjitsuhi = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(mc.Groups("zenjitsuhi").Value, vbCr), vbLf), vbTab), " "), "　")
                dekidaka = fncchardel(fncchardel(fncchardel(mc.Groups("dekidaka").Value, vbCr), vbLf), vbTab)
                urikehaine = fncchardel(fncchardel(fncchardel(mc.Groups("urikehaine").Value, vbCr), vbLf), vbTab)
                urikehaidekidaka = fncchardel(fncchardel(fncchardel(mc.Groups("urikehaidekidaka").Value, vbCr), vbLf), vbTab)
                kaikehaine = fncchardel(fncchardel(fncchardel(mc.Groups("kaikehaine").Value, vbCr), vbLf), vbTab)
                kaikehaidekidaka = fncchardel(fncchardel(fncchardel(mc.Groups("kaikehaidekidaka").Value, vbCr), vbLf), vbTab)

                hajimene = fncchardel(fncchardel(fncchardel(mc.Groups("hajimene").Value, vbCr), vbLf), vbTab)
                takane = fncchardel(fncchardel(fncchardel(mc.Groups("takane").Value, vbCr), vbLf), vbTab)
                yasune = fncchardel(fncchardel(fncchardel(mc.Groups("yasune").Value, vbCr), vbLf), vbTab)

                tangenkabu = ""
                kabukalow = fncchardel(fncchardel(fncchardel(mc.Groups("kabukalow").Value, vbCr), vbLf), vbTab)
                kabukahigh = fncchardel(fncchardel(fncchardel(mc.Groups("kabukahigh").Value, vbCr), vbLf), vbTab)
            Else
            End If

        ElseIf meigara_code2.Text = "1007" Or meigara_code2.Text = "1008" Or meigara_code2.Text = "1009" Then

            ' This pattern needs the literal SIZE=2>, and the limits end in an ASCII P. zenjitsuhi
            ' is read after one more ">", past a tag nested inside its cell.
            Login4mobile_regex = "買気配.*?SIZE=2>(?<owarine>.*?)<.*?SIZE=2>.*?>(?<zenjitsuhi>.*?)<.*?SIZE=2>(?<dekidaka>.*?)<.*?SIZE=2>(?<urikehaine>.*?)<.*?\[(?<urikehaidekidaka>.*?)\].*?SIZE=2>(?<kaikehaine>.*?)<.*?\[(?<kaikehaidekidaka>.*?)\].*?安値.*?SIZE=2>(?<hajimene>.*?)<.*?SIZE=2>(?<takane>.*?)<.*?SIZE=2>(?<yasune>.*?)<.*?制限値幅：(?<kabukalow>.*?)P.*?～(?<kabukahigh>.*?)P"

            reg = New System.Text.RegularExpressions.Regex(Login4mobile_regex, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
            mc = reg.Match(inputdata)

            If mc.Success = True Then
                yoryoku = ""
                ' For codes 1007–1009 only CR, LF and tab are removed. Spaces in the price text
                ' are kept.
                owarine = fncchardel(fncchardel(fncchardel(mc.Groups("owarine").Value, vbCr), vbLf), vbTab)
                zenjitsuhi = fncchardel(fncchardel(fncchardel(mc.Groups("zenjitsuhi").Value, vbCr), vbLf), vbTab)
                dekidaka = fncchardel(fncchardel(fncchardel(mc.Groups("dekidaka").Value, vbCr), vbLf), vbTab)
                urikehaine = fncchardel(fncchardel(fncchardel(mc.Groups("urikehaine").Value, vbCr), vbLf), vbTab)
                urikehaidekidaka = fncchardel(fncchardel(fncchardel(mc.Groups("urikehaidekidaka").Value, vbCr), vbLf), vbTab)
                kaikehaine = fncchardel(fncchardel(fncchardel(mc.Groups("kaikehaine").Value, vbCr), vbLf), vbTab)
                kaikehaidekidaka = fncchardel(fncchardel(fncchardel(mc.Groups("kaikehaidekidaka").Value, vbCr), vbLf), vbTab)

                hajimene = fncchardel(fncchardel(fncchardel(mc.Groups("hajimene").Value, vbCr), vbLf), vbTab)
                takane = fncchardel(fncchardel(fncchardel(mc.Groups("takane").Value, vbCr), vbLf), vbTab)
                yasune = fncchardel(fncchardel(fncchardel(mc.Groups("yasune").Value, vbCr), vbLf), vbTab)

                tangenkabu = ""
                kabukalow = fncchardel(fncchardel(fncchardel(mc.Groups("kabukalow").Value, vbCr), vbLf), vbTab)
                kabukahigh = fncchardel(fncchardel(fncchardel(mc.Groups("kabukahigh").Value, vbCr), vbLf), vbTab)
            Else
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Parses a position-closing page and returns the contract month, current price, change and the
    ''' order price range.
    ''' </summary>
    Private Sub subGetPositionKabuka4m(ByRef inputdata As String, ByRef month As String, ByRef owarine As String, ByRef zenjitsuhi As String, ByRef kabukalow As String, ByRef kabukahigh As String)
        Dim kabukahigh_regex As String
        Dim reg As System.Text.RegularExpressions.Regex
        Dim mc As System.Text.RegularExpressions.Match

        ' month is the text after the first "/" following the form1 tag, up to the next "<".
        ' owarine stops at "(", and the range is the text inside the parentheses after 指値, split
        ' at ～.
        kabukahigh_regex = "先物返済.*?name=""form1"">.*?/(?<month>.*?)<.*?現値:(?<owarine>.*?)\(.*?前比:.*?>(?<zenjitsuhi>.*?)<.*?指値.*?\((?<kabukalow>.*?)～(?<kabukahigh>.*?)\)"

        reg = New System.Text.RegularExpressions.Regex(kabukahigh_regex, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)

        mc = reg.Match(inputdata)
        If mc.Success = True Then
            '株価等の取得
            month = fncchardel(fncchardel(fncchardel(mc.Groups("month").Value, vbCr), vbLf), vbTab)
            owarine = fncchardel(fncchardel(fncchardel(mc.Groups("owarine").Value, vbCr), vbLf), vbTab)
            zenjitsuhi = fncchardel(fncchardel(fncchardel(mc.Groups("zenjitsuhi").Value, vbCr), vbLf), vbTab)
            kabukalow = fncchardel(fncchardel(fncchardel(mc.Groups("kabukalow").Value, vbCr), vbLf), vbTab)
            ' Only kabukahigh has 円 and an ASCII P removed, because the unit follows the upper end
            ' of the range. A full-width Ｐ would not be removed by these calls.
            kabukahigh = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(mc.Groups("kabukahigh").Value, vbCr), vbLf), vbTab), "円"), "P")
        Else

        End If


    End Sub
	''' <summary>
	''' Collects three-character ids from the names of non-empty holding files in apppath. It then
	''' shows up to ten of them in an InputBox and returns the user's choice as a zero-padded
	''' string. It returns "000" when no id is found or the input is not numeric.
	''' </summary>
	Private Function fncGetMultisystemId() As String
        Dim kabuka_en As Integer
        Dim fsize As Long
        Dim tsum As Integer
        Dim mysystemid(10) As String

        Dim p As String
        Dim r As String
        Dim tsum2 As Short
        Dim ttok(10), g(10) As String
        Dim h As Short
        Dim i As String
        tsum = 0
        ' Only the top folder is searched. The files are taken in the order GetFiles returns them,
        ' and that order decides which ids get listed and which one is the default.
        For Each r In IO.Directory.GetFiles(apppath, "*_持ち株情報_*_*.txt", IO.SearchOption.TopDirectoryOnly)
            Dim fi As New IO.FileInfo(r)
            fsize = fi.Length
            ' Zero-length files are skipped, so an empty holding file never adds an id.
            If fsize > 0 Then

                ' The path is split on "_", and the piece at ttok(tsum2) is split again on "." so
                ' that g(1) holds the name part before the extension.
                token(r, "_", ttok, tsum2)
                token(ttok(tsum2), ".", g, h)
                ' Ids that are not exactly three characters long are ignored and do not count
                ' toward the limit.
                If Len(g(1)) = 3 Then
                    tsum = tsum + 1
                    ' When an eleventh id is found, the count is put back to 10 and the loop
                    ' stops. At most ten ids are kept, in mysystemid(1) through mysystemid(10).
                    If tsum > 10 Then
                        tsum = 10
                        Exit For
                    End If

                    mysystemid(tsum) = g(1)

                End If

            End If
        Next

        ' When no file qualifies, "000" is returned without showing a prompt.
        If tsum = 0 Then
            Return "000"
        End If

        p = vbNewLine
        ' Each found id goes on its own line under the prompt text, after a blank line.
        For kabuka_en = 1 To tsum
            p = p & vbNewLine & "マルチシステム番号" & ":" & mysystemid(kabuka_en)
        Next

        ' The first id found is offered as the default answer. Pressing Cancel gives an empty
        ' string, which then fails the numeric test.
        i = InputBox("マルチシステム番号を入力して下さい。" & p, "株てくおーと", mysystemid(1))
        ' A numeric entry is padded to three digits, so "7" becomes "007". CInt rounds a
        ' fractional entry, so "12.6" becomes "013", and a four-digit entry stays four digits
        ' long.
        If IsNumeric(i) = True Then
            Return Format(CInt(i), "000")
        Else
            Return "000"
        End If

	End Function
End Class
