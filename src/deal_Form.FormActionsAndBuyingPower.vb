' Scrapes broker HTML for form action URLs, buying-power amounts, a session hash and CD key, and
' the current date, and sets the window caption and deletes old holdings files. Results go into
' shared fields such as actionstring, StkYoryoku, MrgYoryoku, FtYoryoku, nowdate and GetLoginDate
' rather than being returned, so callers read those fields right after each call. Most parsers
' split the text into lines with token, then cut each line on '>' and '<' and read fixed token
' positions, so they depend on the exact page layout. The rest use regular expressions.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Web
Imports System.Text.RegularExpressions
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form
#Region "変数"

#End Region

    ''' <summary>
    ''' Picks the suppressed or active auto-trading title from MailslotNotOpen, then one of four
    ''' titles from calvafencompanyid 1 to 4 and TrialCompileMode. Each title ends with
    ''' Major.Minor.Revision, each padded to two digits, so version parts 1, 2 and revision 5 give
    ''' "01.02.05". Build is not shown. Any other id leaves the caption unchanged.
    ''' </summary>
    Private Sub subChangeCaption()
        ' When true, the caption uses the 自動売買抑止 wording. Otherwise it uses the 自動売買 wording.
        If Module1.MailslotNotOpen Then
            If calvafencompanyid = 1 Then
                If TrialCompileMode Then
                    Me.Text = "株てくおーと（自動売買抑止：楽天証券特別制限解除版）　Ver.　" & Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00")
                Else
                    Me.Text = "株てくおーと（自動売買抑止：楽天証券）　Ver.　" & Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00")
                End If
            ElseIf calvafencompanyid = 2 Then
                If TrialCompileMode Then
                    Me.Text = "株てくおーと（自動売買抑止：松井証券特別制限解除版）　Ver.　" & Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00")
                Else
                    Me.Text = "株てくおーと（自動売買抑止：松井証券）　Ver.　" & Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00")
                End If
            ElseIf calvafencompanyid = 3 Then
                If TrialCompileMode Then
                    Me.Text = "株てくおーと（自動売買抑止：野村ネット証券特別制限解除版）　Ver.　" & Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00")
                Else
                    Me.Text = "株てくおーと（自動売買抑止：野村ネット証券）　Ver.　" & Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00")
                End If
            ElseIf calvafencompanyid = 4 Then
                If TrialCompileMode Then
                    Me.Text = "株てくおーと（自動売買抑止：カブドットコム証券特別制限解除版）　Ver.　" & Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00")
                Else
                    Me.Text = "株てくおーと（自動売買抑止：カブドットコム証券）　Ver.　" & Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00")
                End If
            Else
            End If
        Else
            If calvafencompanyid = 1 Then
                If TrialCompileMode Then
                    Me.Text = "株てくおーと（自動売買：楽天証券特別制限解除版）　Ver.　" & Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00")
                Else
                    Me.Text = "株てくおーと（自動売買：楽天証券）　Ver.　" & Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00")
                End If
            ElseIf calvafencompanyid = 2 Then
                If TrialCompileMode Then
                    Me.Text = "株てくおーと（自動売買：松井証券特別制限解除版）　Ver.　" & Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00")
                Else
                    Me.Text = "株てくおーと（自動売買：松井証券）　Ver.　" & Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00")
                End If
            ElseIf calvafencompanyid = 3 Then
                If TrialCompileMode Then
                    Me.Text = "株てくおーと（自動売買：野村ネット証券特別制限解除版）　Ver.　" & Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00")
                Else
                    Me.Text = "株てくおーと（自動売買：野村ネット証券）　Ver.　" & Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00")
                End If
            ElseIf calvafencompanyid = 4 Then
                If TrialCompileMode Then
                    Me.Text = "株てくおーと（自動売買：カブドットコム証券特別制限解除版）　Ver.　" & Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00")
                Else
                    Me.Text = "株てくおーと（自動売買：カブドットコム証券）　Ver.　" & Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00")
                End If
            Else
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes holdings files only when tomorrow is the second Friday of a month divisible by 3. It
    ''' runs only outside the 03:00–15:30 window. Example: if the 1st is a Friday and today is the
    ''' 7th, Fridays up to today number 1 and up to tomorrow number 2, so matching files are
    ''' deleted.
    ''' </summary>
    Private Sub subFtInfomationFileDelete()
        Dim fridayCount As Integer = 0
        Dim fridayCountNext As Integer = 0
        ' Compares zero-padded 24-hour "HH:mm" strings, which order the same way as times. Exactly
        ' 03:00 fails the > test and falls into the deleting branch.
        If Format(TimeOfDay, "HH:mm") > "03:00" And Format(TimeOfDay, "HH:mm") <= "15:30" Then
        Else
            If CInt(Format(Now, "MM")) Mod 3 = 0 Then
                Dim dayIndex As Integer
                Dim lastWrite As Date
                For dayIndex = 1 To CInt(Format(Now, "dd"))
                    ' With Sunday as the first day, Weekday returns 6 for Friday.
                    If Weekday(CDate(Format(Now, "yyyy/MM") & "/" & Format(dayIndex, "00")), FirstDayOfWeek.Sunday) = 6 Then
                        fridayCount = fridayCount + 1
                    Else
                    End If
                Next
                ' Runs one day past today. IsDate skips a non-existent day, such as the 32nd of a
                ' 31-day month.
                For dayIndex = 1 To CInt(Format(Now, "dd")) + 1
                    If IsDate(Format(Now, "yyyy/MM") & "/" & Format(dayIndex, "00")) Then
                        If Weekday(CDate(Format(Now, "yyyy/MM") & "/" & Format(dayIndex, "00")), FirstDayOfWeek.Sunday) = 6 Then
                            fridayCountNext = fridayCountNext + 1
                        Else
                        End If
                    Else
                    End If
                Next
                If fridayCount = 1 And fridayCountNext = 2 Then
                    For Each filePath As String In Directory.GetFiles(apppath, "先物口座_持ち株情報*.txt", SearchOption.TopDirectoryOnly)
                        lastWrite = File.GetLastWriteTime(filePath)
                        ' Files last written before 15:30 today are deleted. Files written at or
                        ' after that time are kept.
                        If Date.Compare(lastWrite, Date.Parse(DateString & " 15:30:00")) < 0 Then
                            File.Delete(filePath)
                        Else
                        End If
                    Next
                Else
                End If
            Else
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the first line whose tag text starts with a login form or a bare form action, and
    ''' stores its first quoted value in actionstring. Example: for a line starting with the tag
    ''' form action="/x/y" method=post, the second space token is action="/x/y" and the text inside
    ''' the quotes is /x/y. If nothing matches, actionstring stays empty.
    ''' </summary>
    Private Sub subGetAction(ByRef inputdata As String)
        Dim strLines(10000) As String
        Dim strGt(100) As String
        Dim strLt(100) As String
        Dim strSp(100) As String
        Dim strQt(100) As String
        actionstring = ""
        Dim i, lineCount, gtCount, ltCount, spCount, qtCount As Short
        token(inputdata, vbLf, strLines, lineCount)
        ' Records how many lines were split, whether or not an action is found.
        ActionHtmlNumber = lineCount
        For i = 1 To lineCount
            ' Clears the slots read below, so a line with fewer tokens is not compared against
            ' leftovers from an earlier line.
            strLt(2) = ""
            strSp(2) = ""
            strSp(3) = ""
            strQt(2) = ""
            token(strLines(i), ">", strGt, gtCount)
            token(strGt(1), "<", strLt, ltCount)
            If Mid(strLt(2), 1, 29) = "form name=""loginform"" action=" Then
                ' In the login form, action is the third space-separated token, after the form and
                ' name tokens.
                token(strLt(2), " ", strSp, spCount)
                token(strSp(3), """", strQt, qtCount)
                actionstring = strQt(2)
                Exit For
            End If
            If Mid(strLt(2), 1, 12) = "form action=" Then
                token(strLt(2), " ", strSp, spCount)
                token(strSp(2), """", strQt, qtCount)
                actionstring = strQt(2)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Strips tabs so indented tags start at column 1, then tries five tag layouts in order. The
    ''' action attribute sits at a different space-token position in each layout. If the token at
    ''' that position does not start with "action", scanning moves on to later lines.
    ''' </summary>
    Private Sub subGetAction2(ByRef inputdata As String)
        Dim strLines(10000) As String
        Dim strSp(100) As String
        Dim strQt(100) As String
        actionstring = ""
        Dim i, lineCount, spCount, qtCount As Short
        Dim strData As String
        strData = fncchardel(inputdata, vbTab)
        token(strData, vbLf, strLines, lineCount)
        ActionHtmlNumber = lineCount
        For i = 1 To lineCount
            ' Mid comparisons are case-sensitive, so upper- and lowercase FORM tags need separate
            ' branches.
            If Mid(strLines(i), 1, 31) = "<FORM name=""form"" method=""post""" Then
                token(strLines(i), " ", strSp, spCount)
                If Mid(strSp(4), 1, 6) = "action" Then
                    token(strSp(4), """", strQt, qtCount)
                    actionstring = strQt(2)
                    Exit For
                End If
            ElseIf Mid(strLines(i), 5, 31) = "<form name=""form"" method=""post""" Then
                token(strLines(i), " ", strSp, spCount)
                If Mid(strSp(8), 1, 6) = "action" Then
                    token(strSp(8), """", strQt, qtCount)
                    actionstring = strQt(2)
                    Exit For
                End If
            ElseIf Mid(strLines(i), 1, 31) = "<form name=""form"" method=""post""" Then
                token(strLines(i), " ", strSp, spCount)
                If Mid(strSp(4), 1, 6) = "action" Then
                    token(strSp(4), """", strQt, qtCount)
                    actionstring = strQt(2)
                    Exit For
                End If
            ElseIf Mid(strLines(i), 1, 19) = "<FORM method=""post""" Then
                token(strLines(i), " ", strSp, spCount)
                If Mid(strSp(3), 1, 6) = "action" Then
                    token(strSp(3), """", strQt, qtCount)
                    actionstring = strQt(2)
                    Exit For
                End If
            ElseIf Mid(strLines(i), 1, 19) = "<form method=""post""" Then
                token(strLines(i), " ", strSp, spCount)
                If Mid(strSp(3), 1, 6) = "action" Then
                    token(strSp(3), """", strQt, qtCount)
                    actionstring = strQt(2)
                    Exit For
                End If
            Else
            End If
        Next
    End Sub

    ''' <summary>
    ''' Matches case-insensitively a line with form, then name=, then a double-quoted action value.
    ''' The capture allows only slashes, colons, dots and word characters, so a URL containing ?,
    ''' &amp; or - does not match. Example: a tag with name="f" action="/a/b.do" yields /a/b.do.
    ''' </summary>
    Private Sub subGetAction3(ByRef inputdata As String)
        Dim strLines(10000) As String
        actionstring = ""
        Dim i, lineCount As Short
        Dim formMatch As Match
        token(inputdata, vbLf, strLines, lineCount)
        ActionHtmlNumber = lineCount
        For i = 1 To lineCount
            formMatch = Regex.Match(strLines(i), "form.*name\s*=.*action\s*=\s*""([/:\.\w]+)""", RegexOptions.IgnoreCase)
            If formMatch.Success Then
                actionstring = formMatch.Result("$1")
                Exit For
            End If
        Next
    End Sub

    Private Sub subGetAction1f(ByRef inputdata As String)
        Dim strLines(10000) As String
        actionstring = ""
        Dim i, lineCount As Short
        Dim formMatch As Match
        token(inputdata, vbLf, strLines, lineCount)
        ActionHtmlNumber = lineCount
        For i = 1 To lineCount
            ' The lazy .*? before the quoted group makes url the first quoted value after action,
            ' on a line where method follows it.
            formMatch = Regex.Match(strLines(i), "form.*?action.*?""(?<url>.*?)"".*method", RegexOptions.IgnoreCase)
            If formMatch.Success Then
                actionstring = formMatch.Result("${url}")
                Exit For
            End If
            ' Fallback for a line where method comes before action, which the first pattern cannot
            ' match because it needs method after the URL.
            formMatch = Regex.Match(strLines(i), "form method.*?action.*?""(?<url>.*?)""", RegexOptions.IgnoreCase)
            If formMatch.Success Then
                actionstring = formMatch.Result("${url}")
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finds a label in the seventh '&gt;' token of a line and reads the amount from the next line.
    ''' The cash amount is stored and the scan goes on. The margin amount is stored and the scan
    ''' stops. Neither field is cleared first, so a missing label leaves its earlier value.
    ''' </summary>
    Private Sub subGetYoryoku(ByRef inputdata As String)
        Dim strLines(1000) As String
        Dim strGt(100) As String
        Dim strLt(100) As String
        Dim i, lineCount, gtCount, ltCount As Short
        token(inputdata, vbLf, strLines, lineCount)
        For i = 1 To lineCount
            strGt(7) = ""
            strGt(2) = ""
            token(strLines(i), ">", strGt, gtCount)
            If Mid(strGt(7), 1, 6) = "現物買付余力" Then
                ' Example: a next line of td 1,234,567円 /td gives 1,234,567円 as the text between
                ' the first '>' and the next '<', which becomes "1,234,567". Commas are kept.
                token(strLines(i + 1), ">", strGt, gtCount)
                token(strGt(2), "<", strLt, ltCount)
                StkYoryoku = fncchardel(strLt(1), "円")
            ElseIf Mid(strGt(7), 1, 7) = "信用新規建余力" Then
                token(strLines(i + 1), ">", strGt, gtCount)
                token(strGt(2), "<", strLt, ltCount)
                MrgYoryoku = fncchardel(strLt(1), "円")
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same extraction as subGetYoryoku, with larger arrays for longer pages.
    ''' </summary>
    Private Sub subGetYoryoku3(ByRef inputdata As String)
        Dim strLines(10000) As String
        Dim strGt(1000) As String
        Dim strLt(1000) As String
        Dim i, lineCount, gtCount, ltCount As Short
        token(inputdata, vbLf, strLines, lineCount)
        For i = 1 To lineCount
            strGt(7) = ""
            strGt(2) = ""
            token(strLines(i), ">", strGt, gtCount)
            If Mid(strGt(7), 1, 6) = "現物買付余力" Then
                token(strLines(i + 1), ">", strGt, gtCount)
                token(strGt(2), "<", strLt, ltCount)
                StkYoryoku = fncchardel(strLt(1), "円")
            ElseIf Mid(strGt(7), 1, 7) = "信用新規建余力" Then
                token(strLines(i + 1), ">", strGt, gtCount)
                token(strGt(2), "<", strLt, ltCount)
                MrgYoryoku = fncchardel(strLt(1), "円")
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Looks for the margin-balance label in the third '&gt;' token, reads the amount from the next
    ''' line with 円 removed, and stops at the first match. FtYoryoku is unchanged if the label is
    ''' absent.
    ''' </summary>
    Private Sub subGetFtYoryoku(ByRef inputdata As String)
        Dim strLines(1000) As String
        Dim strGt(100) As String
        Dim strLt(100) As String
        Dim i, lineCount, gtCount, ltCount As Short
        token(inputdata, vbLf, strLines, lineCount)
        For i = 1 To lineCount
            strGt(3) = ""
            token(strLines(i), ">", strGt, gtCount)
            If Mid(strGt(3), 1, 5) = "証拠金余力" Then
                token(strLines(i + 1), ">", strGt, gtCount)
                token(strGt(2), "<", strLt, ltCount)
                FtYoryoku = fncchardel(strLt(1), "円")
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Singleline lets the lazy .*? span line breaks. It captures the path segment between /rwd2/
    ''' and /main/, then the value of the first value="…"/&gt; that follows a "CD" after it. On no
    ''' match, both outputs are set to "".
    ''' </summary>
    Private Sub GetHashValueCdKey(ByRef inputdata As String, ByRef hashValue As String, ByRef cdKey As String)
        Dim pattern As String = "/rwd2/(?<hashValue>.*?)/main/.*?""CD"".*?value=""(?<cdKey>.*?)""/>"
        Dim reg As New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Dim hashMatch As Match = reg.Match(inputdata)
        If hashMatch.Success Then
            hashValue = hashMatch.Groups("hashValue").Value
            cdKey = hashMatch.Groups("cdKey").Value
        Else
            hashValue = ""
            cdKey = ""
        End If
    End Sub

    ''' <summary>
    ''' Reads Module1.ObjWebResponse, not the argument. It takes the text between 更新： and the next
    ''' '&lt;'.
    ''' </summary>
    Private Sub nikkeidateget(ByRef filename As String)
        Dim pattern As String = ">更新：(?<nikkeidate>.*?)<"
        Dim reg As New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Dim dateMatch As Match = reg.Match(Module1.ObjWebResponse)
        nikkeidate = ""
        nowdate = Today
        GetLoginDate = False
        If dateMatch.Success Then
            If IsDate(dateMatch.Groups("nikkeidate").Value) Then
                ' A parsable date becomes an eight-digit yyyyMMdd string. Otherwise nikkeidate
                ' stays "", nowdate stays today and GetLoginDate stays False.
                nikkeidate = Format(CDate(dateMatch.Groups("nikkeidate").Value), "yyyyMMdd")
                ' Formatting to yyyy/MM/dd before CDate drops any time of day.
                nowdate = CDate(Format(CDate(dateMatch.Groups("nikkeidate").Value), "yyyy/MM/dd"))
                GetLoginDate = True
            Else
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Reads Module1.ObjWebResponse. The capture runs from after date-time=" to the next '&gt;', so
    ''' it includes the closing quote, and only its first ten characters are tested as a date.
    ''' </summary>
    Private Sub subGetDatematsui(ByRef inputdata As String)
        Dim pattern As String = "<time date-time=""(?<matsuidate>.*?)>"
        Dim reg As New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Dim dateMatch As Match = reg.Match(Module1.ObjWebResponse)
        ' Value kept when no date is found. Callers tell success from GetLoginDate, not from
        ' nowdate.
        nowdate = CDate("1960/03/30")
        GetLoginDate = False
        If dateMatch.Success Then
            If IsDate(VB.Left(dateMatch.Groups("matsuidate").Value, 10)) Then
                nowdate = CDate(VB.Left(dateMatch.Groups("matsuidate").Value, 10))
                GetLoginDate = True
            Else
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Scans the lines and takes the first one whose third '&gt;' token begins with ten characters
    ''' that IsDate accepts. That date goes into nowdate and GetLoginDate is set to True.
    ''' </summary>
    Private Sub subGetDate(ByRef inputdata As String)
        Dim strLines(5000) As String
        Dim strGt(100) As String
        nowdate = CDate("1960/03/30")
        GetLoginDate = False
        Dim lineCount, gtCount, i As Short
        token(inputdata, vbLf, strLines, lineCount)
        For i = 1 To lineCount
            token(strLines(i), ">", strGt, gtCount)
            If IsDate(VB.Left(strGt(3), 10)) Then
                nowdate = CDate(VB.Left(strGt(3), 10))
                GetLoginDate = True
                Exit For
            End If
        Next
    End Sub
End Class
