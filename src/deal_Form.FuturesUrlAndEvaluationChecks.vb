' Reads futures quote text, spaces, trade-log files and dated check files for the deal form, using
' form state such as the Futures_Option buttons, apppath and the EvaluationNgCheck flag.
' subGetNFutureHttp4m runs one regex over page text and hands one contract row back through its
' ByRef arguments. fncEvaluationFilecheck replays a comma-separated trade log line by line. It
' drops cancelled new orders and compares each opening quantity with the repayments after it. Open
' or part-closed lines go to the swing file, and the log is rewritten with what remains in memory.
' GetSystemEvaluationNgCheck scans a dated file for a negative-quantity marker and latches
' EvaluationNgCheck.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports System.Text.RegularExpressions
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every argument except inputdata is an output. They are assigned only when the wanted match
    ''' is found, so otherwise the caller's values stay as they were.
    ''' </summary>
    Private Sub subGetNFutureHttp4m(ByRef inputdata As String, ByRef lastday As String, ByRef month As String, ByRef owarine As String, ByRef urikehaine As String, ByRef urikehainedekidaka As String, ByRef kaikehaine As String, ByRef kaikehainedekidaka As String, ByRef url As String)
        Dim strbuy As String
        Dim i As Short
        Dim yyyy As String
        Dim dd As String

        ' Each row starts after a "<br>--------------<br>" separator. Captures run in a fixed
        ' order: the year before the "/" that precedes 月限, the month and day after 最終売買日, then 現値,
        ' 売気 with its quantity before 枚, 買気 with its quantity, and the href before a literal "[新"
        ' (the backslash escapes the bracket). Because every gap is lazy, each row is matched as
        ' tightly as possible.
        strbuy = "<br>--------------<br>.*?(?<yyyy>.*?)/.*?月限.*?最終売買日(?<mm>.*?)/(?<dd>.*?)<br>.*?現値:(?<owarine>.*?)<br>.*?売気:(?<urikehaine>.*?)<br>.*?;(?<urikehainedekidaka>.*?)枚.*?買気:(?<kaikehaine>.*?)<br>.*?;(?<kaikehainedekidaka>.*?)枚.*?a href=" & Chr(34) & "(?<url>.*?)" & Chr(34) & ">\" & "[新"
        Dim r As System.Text.RegularExpressions.Regex
        Dim m As System.Text.RegularExpressions.Match
        ' Singleline lets "." cross line breaks, so rows may span several lines. That is also why
        ' every captured value then has vbCr, vbLf and vbTab passed through fncchardel.
        r = New System.Text.RegularExpressions.Regex(strbuy, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        m = r.Match(inputdata)

        i = 0

        ' i counts every match, including ones the option buttons skip. Futures_Option(0) takes
        ' match 1 and Futures_Option(1) takes match 2. If neither is checked, or there are too few
        ' matches, the loop runs out without assigning anything.
        While m.Success
            yyyy = fncchardel(fncchardel(fncchardel(m.Groups.Item("yyyy").Value, vbCr), vbLf), vbTab)
            dd = fncchardel(fncchardel(fncchardel(m.Groups.Item("dd").Value, vbCr), vbLf), vbTab)
            i = i + 1
            If Futures_Option(0).Checked = True And i = 1 Then
                month = fncchardel(fncchardel(fncchardel(m.Groups.Item("mm").Value, vbCr), vbLf), vbTab)
                ' The last day is built as year/month/day from three captures. For example, "Y",
                ' "M" and "D" give "Y/M/D".
                lastday = yyyy & "/" & month & "/" & dd
                owarine = fncchardel(fncchardel(fncchardel(m.Groups.Item("owarine").Value, vbCr), vbLf), vbTab)
                ' Only the sell quote also gets " " passed to fncchardel, as a fourth pass.
                urikehaine = fncchardel(fncchardel(fncchardel(fncchardel(m.Groups.Item("urikehaine").Value, vbCr), vbLf), vbTab), " ")
                urikehainedekidaka = fncchardel(fncchardel(fncchardel(m.Groups.Item("urikehainedekidaka").Value, vbCr), vbLf), vbTab)
                kaikehaine = fncchardel(fncchardel(fncchardel(m.Groups.Item("kaikehaine").Value, vbCr), vbLf), vbTab)
                kaikehainedekidaka = fncchardel(fncchardel(fncchardel(m.Groups.Item("kaikehainedekidaka").Value, vbCr), vbLf), vbTab)
                url = fncchardel(fncchardel(fncchardel(m.Groups.Item("url").Value, vbCr), vbLf), vbTab)
                ' The outputs come from a single match, so the scan stops as soon as the selected
                ' row is copied.
                Exit Sub
            ElseIf Futures_Option(1).Checked = True And i = 2 Then
                month = fncchardel(fncchardel(fncchardel(m.Groups.Item("mm").Value, vbCr), vbLf), vbTab)
                lastday = yyyy & "/" & month & "/" & dd
                owarine = fncchardel(fncchardel(fncchardel(m.Groups.Item("owarine").Value, vbCr), vbLf), vbTab)
                urikehaine = fncchardel(fncchardel(fncchardel(fncchardel(m.Groups.Item("urikehaine").Value, vbCr), vbLf), vbTab), " ")
                urikehainedekidaka = fncchardel(fncchardel(fncchardel(m.Groups.Item("urikehainedekidaka").Value, vbCr), vbLf), vbTab)
                kaikehaine = fncchardel(fncchardel(fncchardel(m.Groups.Item("kaikehaine").Value, vbCr), vbLf), vbTab)
                kaikehainedekidaka = fncchardel(fncchardel(fncchardel(m.Groups.Item("kaikehainedekidaka").Value, vbCr), vbLf), vbTab)
                url = fncchardel(fncchardel(fncchardel(m.Groups.Item("url").Value, vbCr), vbLf), vbTab)
                Exit Sub

            End If
            m = m.NextMatch()
        End While


    End Sub


    Private Function spacealldel(ByRef text_Renamed As String) As String
        '文字列から半角・全角スペースを除く
        Dim result_String As String
        Dim splitText As String
        Dim Parts(1000) As String
        Dim TokenN As Short
        Dim i As Short

        ' Parts are read from index 1 to TokenN, so the joins rely on token filling Parts starting
        ' at 1.
        token(text_Renamed, " ", Parts, TokenN)
        splitText = ""
        For i = 1 To TokenN
            splitText = splitText & Parts(i)
        Next
        token(splitText, ChrW(&H3000), Parts, TokenN)
        result_String = ""
        For i = 1 To TokenN
            result_String = result_String & Parts(i)
        Next
        spacealldel = result_String
    End Function
    ''' <summary>
    ''' The return value is set to True at the start and never changed. A missing file leaves both
    ''' files untouched. write_Renamed(1..Endcheck) is a stack of kept lines, and only it is written
    ''' back to the log at the end.
    ''' </summary>
    Private Function fncEvaluationFilecheck(ByRef filename As String) As Boolean
        Dim i, j As Integer
        Dim retBuf2 As String
        Dim retBuf(100) As String
        Dim retBufN As Short
        Dim retBuf1(100) As String
        Dim retBuf1N As Short
        Dim retBuf3(100) As String
        Dim retBuf3N As Short
        ' strbuy holds the quantity of the current opening line, and strum sums the repayment
        ' quantities seen since then. They are Double, so under Option Strict Off the string
        ' quantities in retBuf1(2) are added numerically.
        Dim strbuy, strum As Double
        Dim BeforetimeString As String
        Dim f As Integer
        Dim swingFilename As String
        Dim sellText As String
        Dim buyText As String
        Dim Endcheck As Integer
        Dim BeforetimeStr As String

        Dim write_Renamed(10000) As String
        fncEvaluationFilecheck = True


        strbuy = 0
        strum = 0
        Endcheck = 0
        BeforetimeStr = ""
        If Dir(filename, vbNormal) <> "" Then
            j = FreeFile
            FileOpen(j, filename, OpenMode.Input, OpenAccess.Read)
            buyText = ""
            Do Until EOF(j)
                ' buyText keeps the raw current line, because sellText and retBuf are overwritten
                ' later in the same pass.
                sellText = LineInput(j)
                buyText = sellText
                token(sellText, ",", retBuf, retBufN)
                ' Field 6 is split on the full-width colon. retBuf1(1) is its label and retBuf1(2)
                ' its quantity.
                token(retBuf(6), "：", retBuf1, retBuf1N)
                ' A cancel line removes the last kept line whose field 3 equals the cancel line's
                ' field 3 and whose field 2 starts with 新規注文. f ends as the highest such index,
                ' because the scan does not stop at the first hit.
                If retBuf(4) = "取引種別：取消注文" Then
                    f = 0
                    For i = 1 To Endcheck
                        sellText = write_Renamed(i)
                        token(sellText, ",", retBuf1, retBuf1N)
                        If retBuf(3) = retBuf1(3) And Mid(retBuf1(2), 1, 4) = "新規注文" Then
                            f = i
                        Else
                        End If
                    Next i
                    ' Every later entry shifts down one slot over the removed index, and the stack
                    ' shrinks by one. The cancel line itself is never kept.
                    If f <> 0 Then
                        For i = 1 To Endcheck - 1
                            If i >= f Then
                                write_Renamed(i) = write_Renamed(i + 1)
                            Else
                            End If
                        Next i
                        Endcheck = Endcheck - 1
                    Else
                    End If
                ElseIf BeforetimeStr = "" Or BeforetimeStr = retBuf(4) Then
                    If BeforetimeStr = retBuf(4) Then
                        ' When repayments equal the opening quantity, the previous group is closed
                        ' and nothing is written out.
                        If strbuy = strum Then

                        Else
                            ' No repayment at all: the previous kept line, if it shares field 4,
                            ' and the current line are written to the swing file. One kept entry
                            ' is then popped.
                            If strum = 0 Then
                                token(write_Renamed(Endcheck), ",", retBuf3, retBuf3N)
                                If retBuf(4) = retBuf3(4) Then
                                    BeforetimeString = write_Renamed(Endcheck)
                                Else
                                    BeforetimeString = ""
                                End If
                                swingFilename = apppath & "スイング売買データ" & ".txt"
                                f = FreeFile
                                ' OpenMode.Output replaces whatever the swing file held, so each
                                ' write leaves only that write's lines in it.
                                FileOpen(f, swingFilename, OpenMode.Output, OpenAccess.Write)
                                If BeforetimeString = "" Then
                                Else
                                    PrintLine(f, BeforetimeString)
                                End If
                                PrintLine(f, sellText)
                                FileClose(f)
                                Endcheck = Endcheck - 1
                            Else
                                token(write_Renamed(Endcheck), ",", retBuf, retBufN)
                                token(retBuf(6), "：", retBuf1, retBuf1N)
                                ' The time in field 1 of the last kept line is tested. The "HH:mm"
                                ' strings compare correctly as text because they are zero-padded;
                                ' for example, "15:12" falls between "15:10" and "15:15". And
                                ' binds tighter than Or, giving two windows.
                                If Format(CDate(retBuf(1)), "HH:mm") >= "15:10" And Format(CDate(retBuf(1)), "HH:mm") <= "15:15" Or Format(CDate(retBuf(1)), "HH:mm") >= "02:55" And Format(CDate(retBuf(1)), "HH:mm") <= "03:00" Then
                                    ' Inside a window, a copy of the last kept line is pushed with
                                    ' field 6 set to label "：" and the remainder. For example,
                                    ' strbuy 5 and strum 2 give "：3", since "-" is evaluated
                                    ' before "&".
                                    sellText = retBuf(1) & "," & retBuf(2) & "," & retBuf(3) & "," & retBuf(4) & "," & retBuf(5) & "," & retBuf1(1) & "：" & strbuy - strum & "," & retBuf(7) & "," & retBuf(8) & "," & retBuf(9) & "," & retBuf(10) & "," & retBuf(11) & "," & retBuf(12)
                                    Endcheck = Endcheck + 1
                                    write_Renamed(Endcheck) = sellText
                                Else

                                    ' Outside the windows, every kept line plus sellText goes to
                                    ' the swing file and the stack is emptied.
                                    swingFilename = apppath & "スイング売買データ" & ".txt"
                                    f = FreeFile
                                    FileOpen(f, swingFilename, OpenMode.Output, OpenAccess.Write)
                                    For i = 1 To Endcheck
                                        retBuf2 = write_Renamed(i)
                                        PrintLine(f, retBuf2)
                                    Next i
                                    PrintLine(f, sellText)
                                    FileClose(f)
                                    Endcheck = 0
                                End If
                                ' retBuf and retBuf1 were overwritten by the kept line's fields.
                                ' Re-splitting buyText makes the reset below start the new group
                                ' from the current line.
                                sellText = buyText
                                token(sellText, ",", retBuf, retBufN)
                                token(retBuf(6), "：", retBuf1, retBuf1N)
                            End If
                        End If
                    Else

                    End If
                    ' A new group starts from this line. Its field 4 becomes the key, its field 6
                    ' quantity becomes strbuy, and it is pushed.
                    strbuy = 0
                    strum = 0
                    BeforetimeStr = retBuf(4)
                    strbuy = strbuy + retBuf1(2)
                    Endcheck = Endcheck + 1
                    write_Renamed(Endcheck) = sellText
                ElseIf BeforetimeStr <> "" And BeforetimeStr <> retBuf(4) And Mid(retBuf(4), 1, 7) <> "取引種別：返済" Then
                    If strbuy = strum Then
                    Else
                        If strum = 0 Then
                            swingFilename = apppath & "スイング売買データ" & ".txt"
                            f = FreeFile
                            FileOpen(f, swingFilename, OpenMode.Output, OpenAccess.Write)
                            PrintLine(f, sellText)
                            FileClose(f)
                            Endcheck = Endcheck - 1
                        Else
                            token(write_Renamed(Endcheck), ",", retBuf, retBufN)
                            token(retBuf(6), "：", retBuf1, retBuf1N)
                            If Format(CDate(retBuf(1)), "HH:mm") >= "15:10" And Format(CDate(retBuf(1)), "HH:mm") <= "15:15" Or Format(CDate(retBuf(1)), "HH:mm") >= "02:55" And Format(CDate(retBuf(1)), "HH:mm") <= "03:00" Then
                                sellText = retBuf(1) & "," & retBuf(2) & "," & retBuf(3) & "," & retBuf(4) & "," & retBuf(5) & "," & retBuf1(1) & "：" & strbuy - strum & "," & retBuf(7) & "," & retBuf(8) & "," & retBuf(9) & "," & retBuf(10) & "," & retBuf(11) & "," & retBuf(12)
                                Endcheck = Endcheck + 1
                                write_Renamed(Endcheck) = sellText
                            Else

                                swingFilename = apppath & "スイング売買データ" & ".txt"
                                f = FreeFile
                                FileOpen(f, swingFilename, OpenMode.Output, OpenAccess.Write)
                                For i = 1 To Endcheck
                                    retBuf2 = write_Renamed(i)
                                    PrintLine(f, retBuf2)
                                Next i
                                PrintLine(f, sellText)
                                FileClose(f)
                                Endcheck = 0
                            End If
                            sellText = buyText
                            token(sellText, ",", retBuf, retBufN)
                            token(retBuf(6), "：", retBuf1, retBuf1N)
                        End If
                    End If
                    strbuy = 0
                    strum = 0
                    BeforetimeStr = retBuf(4)
                    strbuy = strbuy + retBuf1(2)
                    Endcheck = Endcheck + 1
                    write_Renamed(Endcheck) = sellText
                Else
                    ' What remains is a line with a different key that starts with 取引種別：返済. Its
                    ' quantity counts as a repayment against the open group and is kept.
                    strum = strum + retBuf1(2)
                    Endcheck = Endcheck + 1
                    write_Renamed(Endcheck) = sellText
                End If
            Loop
            FileClose(j)
            ' After the last line, the final group is settled once more. It uses buyText, the last
            ' raw line, and the retBuf fields still in memory.
            If strbuy = strum Then
            Else
                If strum = 0 Then
                    swingFilename = apppath & "スイング売買データ" & ".txt"
                    f = FreeFile
                    FileOpen(f, swingFilename, OpenMode.Output, OpenAccess.Write)
                    PrintLine(f, buyText)
                    FileClose(f)
                    Endcheck = Endcheck - 1
                Else
                    If Format(CDate(retBuf(1)), "HH:mm") >= "15:10" And Format(CDate(retBuf(1)), "HH:mm") <= "15:15" Or Format(CDate(retBuf(1)), "HH:mm") >= "02:55" And Format(CDate(retBuf(1)), "HH:mm") <= "03:00" Then
                        sellText = retBuf(1) & "," & retBuf(2) & "," & retBuf(3) & "," & retBuf(4) & "," & retBuf(5) & "," & retBuf1(1) & "：" & strbuy - strum & "," & retBuf(7) & "," & retBuf(8) & "," & retBuf(9) & "," & retBuf(10) & "," & retBuf(11) & "," & retBuf(12)
                        Endcheck = Endcheck + 1
                        write_Renamed(Endcheck) = sellText
                    Else

                        swingFilename = apppath & "スイング売買データ" & ".txt"

                        f = FreeFile
                        FileOpen(f, swingFilename, OpenMode.Output, OpenAccess.Write)
                        For i = 1 To Endcheck
                            retBuf2 = write_Renamed(i)
                            PrintLine(f, retBuf2)
                        Next i
                        FileClose(f)
                        Endcheck = 0
                    End If
                End If
            End If
            j = FreeFile
            FileOpen(j, filename, OpenMode.Output, OpenAccess.Write)
            For i = 1 To Endcheck
                sellText = write_Renamed(i)
                PrintLine(j, sellText)
            Next i
            FileClose(j)
        Else
        End If

    End Function

    ''' <summary>
    ''' EvaluationNgCheck works as a latch. This method only ever sets it to True, and once it is
    ''' True the file is no longer read.
    ''' </summary>
    Private Sub GetSystemEvaluationNgCheck(ByRef yyyymmdd As Date, ByRef file As String)
        Dim Buffer As String
        Dim filenum As Integer
        Dim strPattern As String
        Dim myRegExp As Regex
        Dim myMatch As Match
        Dim filename As String


        ' The pattern has no regex metacharacters, so it matches the literal text 枚数：-. The
        ' IgnoreCase and Singleline options have no effect on it.
        strPattern = "枚数：-"
        myRegExp = New Regex(strPattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        Buffer = ""

        filenum = FreeFile()
        ' The name is file, then CalvafencompanyidCharacter, then the date as yyyyMMdd, then
        ' ".txt".
        filename = file & CalvafencompanyidCharacter & Format(yyyymmdd, "yyyyMMdd") & ".txt"

        If Dir(filename, vbNormal) <> "" And EvaluationNgCheck = False Then
            FileOpen(filenum, filename, OpenMode.Input, OpenAccess.Read)
            Do Until EOF(filenum)
                ' The whole file is gathered one character per InputString call before a single
                ' match is run.
                Buffer = Buffer & InputString(filenum, 1)
            Loop
            FileClose(filenum)
            myMatch = myRegExp.Match(Buffer)
            If myMatch.Success Then

                EvaluationNgCheck = True


            Else

            End If

        Else

        End If


    End Sub
End Class
