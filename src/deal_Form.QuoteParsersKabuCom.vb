' Two routines pull quote fields out of fetched page text and return them through ByRef string
' arguments. subGetKabuka4 splits the input into lines and walks them in order. Each line is
' tested against Japanese labels, and the value is read from that line or from a fixed number of
' lines below it. subGetKabuka4m instead runs one Singleline, case-insensitive regex over the
' whole text, choosing the pattern by the code in the meigara_code text box, and copies out the
' named groups. Neither routine reports success; outputs it does not reach keep whatever the
' caller passed in.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナによって生成されたコード "
#End Region 
    ''' <summary>
    ''' Because each label test is an ElseIf, branch order decides which layout wins for a line. The
    ''' loop ends early at a 安値 label in the second field (Exit For), or when a tab-stripped line
    ''' starts with "PTS" (Exit Sub). meigaracode only affects the 制限値幅 branch, and infomation is
    ''' cleared only when a buying-power label is found.
    ''' </summary>
    Private Sub subGetKabuka4(ByRef inputdata As String, ByVal meigaracode As String, ByRef hajimene As String, ByRef takane As String, ByRef yasune As String, ByRef owarine As String, ByRef dekidaka As String, ByRef zenjitsuhi As String, ByRef infomation As String, ByRef yoryoku As String, ByRef tangenkabu As String, ByRef kabukalow As String, ByRef kabukahigh As String)
        ' satoemp holds the input lines from index 1. Lookahead reads reach up to count+15 in it.
        ' The smaller arrays are reused for the pieces of one line at a time.
        Dim satoemp(10000), satoemp2(1000), satoemp3(1000), satoemp4(1000), satoemp5(1000) As String
        Dim sposition, count, windowsend, Num2 As Short
        Dim Temp As String
        Dim satonum As Integer
        Dim sposition2, sposition3, windowsend2 As Short
        ' Clearing owarine gates the branches below: both 現値 branches require it empty, so only
        ' the first price label is taken, and the 前日< branch requires it already filled.
        owarine = ""

        sposition = 0
        count = 1

        ' windowsend receives the number of lines and bounds the loop.
        token(inputdata, vbLf, satoemp, windowsend)

        For count = 1 To windowsend '>〓Ｇグリッ
            ' satoemp2 is reused for every line and every lookahead split, so the first three
            ' pieces are blanked to stop labels from a previous line being compared again.
            satoemp2(1) = ""
            satoemp2(2) = ""
            satoemp2(3) = ""

            ' The branches compare the piece after the first ">" (index 2) and after the second
            ' (index 3). For example, "<td>高値</td>" gives "高値</td" at index 2.
            token(satoemp(count), ">", satoemp2, sposition2)

            token(satoemp(count), "【", satoemp5, sposition3)
            ' Temp is used only by the PTS test at the end of the chain.
            Temp = fncchardel(satoemp(count), vbTab)
            ' The value sits three lines below the label, before 円. Tabs and half- and full-width
            ' spaces are passed to fncchardel, so "\t 1,234,567 円" would give "1,234,567".
            If Mid(satoemp2(2), 1, 10) = "保証金代用買付可能額" Then
                token(satoemp(count + 3), "円", satoemp2, sposition2)
                infomation = ""
                yoryoku = fncchardel(fncchardel(fncchardel(satoemp2(1), vbTab), " "), "　")

            ElseIf Mid(satoemp2(2), 1, 9) = "信用新規建玉可能額" Then
                token(satoemp(count + 1), "円", satoemp2, sposition2)
                infomation = ""
                yoryoku = fncchardel(spacealldel(satoemp2(1)), vbTab)

            ElseIf Mid(satoemp2(2), 1, 9) = "先物新規建玉可能額" Then
                token(satoemp(count + 3), "円", satoemp2, sposition2)
                infomation = ""
                yoryoku = fncchardel(fncchardel(spacealldel(satoemp2(1)), vbCr), vbTab)

            ElseIf Mid(fncchardel(fncchardel(fncchardel(satoemp2(1), vbTab), " "), "　"), 1, 4) = "(単位：" Then
                token(satoemp2(1), "：", satoemp3, Num2)
                token(satoemp3(2), "株", satoemp4, sposition)
                tangenkabu = spacealldel(satoemp4(1))

            ElseIf Mid(satoemp5(2), 1, 5) = "注文単位:" Then
                token(satoemp5(2), ":", satoemp3, Num2)
                token(satoemp3(2), "枚", satoemp4, sposition)
                tangenkabu = spacealldel(satoemp4(1))

            ElseIf Mid(satoemp2(2), 1, 5) = "制限値幅<" Then
                ' For codes 1007 and 1008, the lower and upper limits are the next two lines, each
                ' cut before Ｐ. Other codes read the third piece of this line split on 円:
                ' "：900円～1,300円" gives "900" and "1,300" once "：" and "～" are removed.
                If meigaracode = "1007" Or meigaracode = "1008" Then
                    token(fncchardel(fncchardel(satoemp(count + 1), vbCr), vbTab), "Ｐ", satoemp4, sposition)
                    kabukalow = satoemp4(1)
                    token(fncchardel(fncchardel(satoemp(count + 2), vbCr), vbTab), "Ｐ", satoemp4, sposition)
                    kabukahigh = satoemp4(1)
                Else
                    token(satoemp2(3), "円", satoemp4, sposition)
                    kabukalow = fncchardel(fncchardel(satoemp4(1), "："), "～")
                    kabukahigh = fncchardel(fncchardel(satoemp4(2), "："), "～")
                End If

            ElseIf Mid(satoemp2(3), 1, 2) = "現値" And owarine = "" Then
                owarine = fncchardel(fncchardel(spacealldel(satoemp(count + 2)), vbCr), vbTab)
                token(satoemp(count + 8), ">", satoemp2, sposition2)
                token(satoemp2(3), "<", satoemp3, Num2)
                If IsNumeric(fncchardel(fncchardel(satoemp3(1), "+"), "-")) Then
                    zenjitsuhi = satoemp3(1)
                Else
                    '"待機表示"
                End If

            ElseIf Mid(satoemp2(2), 1, 3) = "前日<" And owarine <> "" Then
                token(satoemp(count + 1), ">", satoemp3, Num2)
                token(satoemp3(2), "<", satoemp4, sposition)
                zenjitsuhi = satoemp4(1)
                If IsNumeric(owarine) And IsNumeric(zenjitsuhi) Then
                    zenjitsuhi = CStr(CDbl(owarine) - CDbl(zenjitsuhi))
                Else
                    zenjitsuhi = ""
                End If

            ElseIf Mid(satoemp2(2), 1, 3) = "現値<" And owarine = "" Then
                token(satoemp(count + 1), ">", satoemp3, Num2)
                token(satoemp3(3), "<", satoemp4, sposition)
                owarine = satoemp4(1)
                For satonum = count + 9 To count + 15
                    ' Blanked so a line without "<" cannot pass the numeric test with the previous
                    ' line's value.
                    satoemp3(1) = ""
                    token(satoemp(satonum), ">", satoemp2, sposition2)
                    token(satoemp2(3), "<", satoemp3, Num2)
                    If IsNumeric(fncchardel(fncchardel(satoemp3(1), "+"), "-")) Then
                        zenjitsuhi = satoemp3(1)
                        Exit For
                    End If
                Next satonum

            ElseIf Mid(satoemp2(3), 1, 3) = "VOL" Then
                token(satoemp(count + 1), ">", satoemp2, sposition2)
                token(satoemp2(3), "<", satoemp3, Num2)
                dekidaka = spacealldel(satoemp3(1))

            ElseIf Mid(satoemp2(2), 1, 3) = "出来<" Then
                token(satoemp(count + 1), ">", satoemp3, Num2)
                token(satoemp3(2), "<", satoemp4, sposition)
                dekidaka = satoemp4(1)

            ElseIf Mid(satoemp2(3), 1, 3) = "売買高" Then
                dekidaka = fncchardel(fncchardel(satoemp(count + 2), vbCr), vbTab)

            ElseIf Mid(satoemp2(3), 1, 2) = "始値" Then
                hajimene = fncchardel(fncchardel(satoemp(count + 2), vbCr), vbTab)

            ElseIf Mid(satoemp2(2), 1, 2) = "始値" Then
                token(satoemp(count + 1), ">", satoemp2, sposition2)
                token(satoemp2(2), "<", satoemp3, Num2)
                hajimene = spacealldel(satoemp3(1))

            ElseIf Mid(satoemp2(3), 1, 2) = "高値" Then
                takane = fncchardel(fncchardel(satoemp(count + 2), vbCr), vbTab)

            ElseIf Mid(satoemp2(2), 1, 2) = "高値" Then
                token(satoemp(count + 1), ">", satoemp2, sposition2)
                token(satoemp2(2), "<", satoemp3, Num2)
                takane = spacealldel(satoemp3(1))

            ElseIf Mid(satoemp2(3), 1, 2) = "安値" Then
                yasune = fncchardel(fncchardel(satoemp(count + 2), vbCr), vbTab)

            ElseIf Mid(satoemp2(2), 1, 2) = "安値" Then
                token(satoemp(count + 1), ">", satoemp2, sposition2)
                token(satoemp2(2), "<", satoemp3, Num2)
                yasune = spacealldel(satoemp3(1))

                '「これで終了」
                Exit For

            ElseIf Mid(Temp, 1, 3) = "PTS" Then
                Exit Sub
            End If
        Next count
    End Sub
    ''' <summary>
    ''' The code is read from meigara_code.Text rather than passed in. Codes 1005/1006 and 1007–1009
    ''' each get their own pattern; any other code assigns nothing.
    ''' </summary>
    Private Sub subGetKabuka4m(ByRef inputdata As String, ByRef hajimene As String, ByRef takane As String, ByRef yasune As String, ByRef owarine As String, ByRef dekidaka As String, ByRef zenjitsuhi As String, ByRef urikehaine As String, ByRef urikehaidekidaka As String, ByRef kaikehaine As String, ByRef kaikehaidekidaka As String, ByRef yoryoku As String, ByRef tangenkabu As String, ByRef kabukalow As String, ByRef kabukahigh As String)
        Dim ReadData As String = ""
        ' Built from the still-empty ReadData. Each branch replaces it before matching, and the
        ' Else path never uses it.
        Dim reg As New System.Text.RegularExpressions.Regex( _
                ReadData, _
                System.Text.RegularExpressions.RegexOptions.IgnoreCase _
                Or System.Text.RegularExpressions.RegexOptions.Singleline)      '「1行目」
        Dim m As System.Text.RegularExpressions.Match

        If meigara_code.Text = "1005" Or meigara_code.Text = "1006" Then
            ' Lazy .*? with Singleline lets each step cross line breaks and stop at the nearest
            ' next marker, so groups must appear in this order. The price, change, one skipped
            ' cell and volume follow 買気配. Each quote is followed by a bracketed volume. Open, high
            ' and low follow 安値. If any marker is missing, the whole match fails. Example:
            ' "制限値幅：900円～1,300円" gives kabukalow "900" and kabukahigh "1,300".
            ReadData = "新規建玉可能額.*?SIZE.*?2.*?>(?<yoryoku>.*?)円" _
            & ".*?買気配.*?SIZE.*?2.*?>(?<owarine>.*?)<.*?SIZE.*?2.*?>(?<zenjitsuhi>.*?)<" _
            & ".*?SIZE.*?2.*?>.*?SIZE.*?2.*?>(?<dekidaka>.*?)<" _
            & ".*?SIZE.*?2.*?>(?<urikehaine>.*?)<.*?\[(?<urikehaidekidaka>.*?)\]" _
            & ".*?SIZE.*?2.*?>(?<kaikehaine>.*?)<.*?\[(?<kaikehaidekidaka>.*?)\]" _
            & ".*?安値.*?SIZE.*?2.*?>(?<hajimene>.*?)<.*?SIZE.*?2.*?>(?<takane>.*?)<.*?SIZE.*?2.*?>(?<yasune>.*?)<" _
            & ".*?注文単位:(?<tangenkabu>.*?)枚.*?制限値幅：(?<kabukalow>.*?)円.*?～(?<kabukahigh>.*?)円"
            reg = New System.Text.RegularExpressions.Regex( _
            ReadData, _
            System.Text.RegularExpressions.RegexOptions.IgnoreCase _
            Or System.Text.RegularExpressions.RegexOptions.Singleline)      '「1行目」

            '「マッチする対象を探す」
            m = reg.Match(inputdata)
            If m.Success Then

                ' Only yoryoku, owarine, zenjitsuhi and tangenkabu also have half- and full-width
                ' spaces passed for removal; the rest get CR, LF and tab only.
                yoryoku = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(m.Groups("yoryoku").Value, vbCr), vbLf), vbTab), " "), "　")
                owarine = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(m.Groups("owarine").Value, vbCr), vbLf), vbTab), " "), "　")
                zenjitsuhi = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(m.Groups("zenjitsuhi").Value, vbCr), vbLf), vbTab), " "), "　")
                dekidaka = fncchardel(fncchardel(fncchardel(m.Groups("dekidaka").Value, vbCr), vbLf), vbTab)
                urikehaine = fncchardel(fncchardel(fncchardel(m.Groups("urikehaine").Value, vbCr), vbLf), vbTab)
                urikehaidekidaka = fncchardel(fncchardel(fncchardel(m.Groups("urikehaidekidaka").Value, vbCr), vbLf), vbTab)
                kaikehaine = fncchardel(fncchardel(fncchardel(m.Groups("kaikehaine").Value, vbCr), vbLf), vbTab)
                kaikehaidekidaka = fncchardel(fncchardel(fncchardel(m.Groups("kaikehaidekidaka").Value, vbCr), vbLf), vbTab)
                hajimene = fncchardel(fncchardel(fncchardel(m.Groups("hajimene").Value, vbCr), vbLf), vbTab)
                takane = fncchardel(fncchardel(fncchardel(m.Groups("takane").Value, vbCr), vbLf), vbTab)
                yasune = fncchardel(fncchardel(fncchardel(m.Groups("yasune").Value, vbCr), vbLf), vbTab)
                tangenkabu = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(m.Groups("tangenkabu").Value, vbCr), vbLf), vbTab), " "), "　")
                kabukalow = fncchardel(fncchardel(fncchardel(m.Groups("kabukalow").Value, vbCr), vbLf), vbTab)
                kabukahigh = fncchardel(fncchardel(fncchardel(m.Groups("kabukahigh").Value, vbCr), vbLf), vbTab)
            Else
                '"待機表示"
            End If
        ElseIf meigara_code.Text = "1007" Or meigara_code.Text = "1008" Or meigara_code.Text = "1009" Then
            ' Identical to the pattern above, except that the price limits end with Ｐ instead of
            ' 円.
            ReadData = "新規建玉可能額.*?SIZE.*?2.*?>(?<yoryoku>.*?)円" _
            & ".*?買気配.*?SIZE.*?2.*?>(?<owarine>.*?)<.*?SIZE.*?2.*?>(?<zenjitsuhi>.*?)<" _
            & ".*?SIZE.*?2.*?>.*?SIZE.*?2.*?>(?<dekidaka>.*?)<" _
            & ".*?SIZE.*?2.*?>(?<urikehaine>.*?)<.*?\[(?<urikehaidekidaka>.*?)\]" _
            & ".*?SIZE.*?2.*?>(?<kaikehaine>.*?)<.*?\[(?<kaikehaidekidaka>.*?)\]" _
            & ".*?安値.*?SIZE.*?2.*?>(?<hajimene>.*?)<.*?SIZE.*?2.*?>(?<takane>.*?)<.*?SIZE.*?2.*?>(?<yasune>.*?)<" _
            & ".*?注文単位:(?<tangenkabu>.*?)枚.*?制限値幅：(?<kabukalow>.*?)Ｐ.*?～(?<kabukahigh>.*?)Ｐ"
            reg = New System.Text.RegularExpressions.Regex( _
            ReadData, _
            System.Text.RegularExpressions.RegexOptions.IgnoreCase _
            Or System.Text.RegularExpressions.RegexOptions.Singleline)      '「1行目」

            '「マッチする対象を探す」
            m = reg.Match(inputdata)
            If m.Success Then

                yoryoku = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(m.Groups("yoryoku").Value, vbCr), vbLf), vbTab), " "), "　")
                ' Unlike the 1005/1006 branch, spaces are not passed for removal from owarine
                ' here.
                owarine = fncchardel(fncchardel(fncchardel(m.Groups("owarine").Value, vbCr), vbLf), vbTab)
                zenjitsuhi = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(m.Groups("zenjitsuhi").Value, vbCr), vbLf), vbTab), " "), "　")
                dekidaka = fncchardel(fncchardel(fncchardel(m.Groups("dekidaka").Value, vbCr), vbLf), vbTab)
                urikehaine = fncchardel(fncchardel(fncchardel(m.Groups("urikehaine").Value, vbCr), vbLf), vbTab)
                urikehaidekidaka = fncchardel(fncchardel(fncchardel(m.Groups("urikehaidekidaka").Value, vbCr), vbLf), vbTab)
                kaikehaine = fncchardel(fncchardel(fncchardel(m.Groups("kaikehaine").Value, vbCr), vbLf), vbTab)
                kaikehaidekidaka = fncchardel(fncchardel(fncchardel(m.Groups("kaikehaidekidaka").Value, vbCr), vbLf), vbTab)
                hajimene = fncchardel(fncchardel(fncchardel(m.Groups("hajimene").Value, vbCr), vbLf), vbTab)
                takane = fncchardel(fncchardel(fncchardel(m.Groups("takane").Value, vbCr), vbLf), vbTab)
                yasune = fncchardel(fncchardel(fncchardel(m.Groups("yasune").Value, vbCr), vbLf), vbTab)
                tangenkabu = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(m.Groups("tangenkabu").Value, vbCr), vbLf), vbTab), " "), "　")
                kabukalow = fncchardel(fncchardel(fncchardel(m.Groups("kabukalow").Value, vbCr), vbLf), vbTab)
                kabukahigh = fncchardel(fncchardel(fncchardel(m.Groups("kabukahigh").Value, vbCr), vbLf), vbTab)
            Else
                '"待機表示"
            End If
        Else
        End If
    End Sub
End Class
