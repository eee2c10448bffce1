' Summarises per-system trade records from a comma-separated file, performs HTTP GET requests,
' writes timing and trace logs, refreshes searches by stock code, and splits strings into tokens.
' PutSystemEvaluationIndividual reads its input twice: first to collect distinct system numbers,
' then to add each row into that system's totals, before writing one summary CSV. GetoHttp fills
' Module1.ObjWebResponse and oHttpStatus, and shares counters with the rest of the form
' (BeforeStatusid, SameBeforeStatusidCount, GetPostoHttpCount, GetPostError, GetPostErrDateTime)
' across calls. token is the common splitter used by PutSystemEvaluationIndividual and fnchidden;
' it fills a caller-owned array from index 1.
Option Strict Off
Option Explicit On
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form
	
	'IE追加
	
	Private Sub PutSystemEvaluationIndividual(ByRef file As String, ByRef Outfile As String)


        ' Writes a summary CSV with one row per system number. Input rows are kept only when
        ' fields 7, 8 and 9 (quantity, profit or loss, system number) are numeric, so a header row
        ' drops out. Only 100 slots exist, so the input may hold at most 100 distinct system
        ' numbers.
        Dim outfh As Integer
        Dim fh As Integer
        Dim readtext As String
        Dim linetext As String
        ' Fields are stored from index 1, so a line can hold at most 100 fields; index 0 stays
        ' unused.
        Dim data(100) As String
        Dim datacount As Short
        Dim count As Integer
        Dim writetext As String
        Dim SystemEvaluationIndividual(99) As IndividualEvaluation
        Dim SystemEvaluationIndividualNumber(99) As Integer
        Dim searchflag As Boolean
        Dim SystemEvaluationIndividualCount As Integer
        Dim searchcount As Integer

        Dim stSeparate As String
        ' Every number slot starts at 9999, so unused slots sort to the end once the array is
        ' sorted.
        SystemEvaluationIndividualCount = 0
        For count = 0 To 99
            SystemEvaluationIndividual(count) = New IndividualEvaluation
            SystemEvaluationIndividualNumber(count) = 9999
        Next

        ' The output name comes from the input path split at the first full-width "（". Example:
        ' "評価結果XXXX（A）.csv" gives data(1)="評価結果XXXX" and data(2)="A）.csv". The last 4 characters
        ' of data(1) are dropped, giving "評価結果システム名毎の評価（A）.csv". data(1) must be at least 4
        ' characters long.
        readtext = file
        stSeparate = "（"
        token(readtext, stSeparate, data, datacount)
        ' Nothing is written when the path has no "（" or the file does not exist; Outfile then
        ' keeps the value the caller passed in.
        If datacount > 1 And Dir(readtext) <> "" Then

            writetext = data(1).Substring(0, data(1).Length - 4) + "システム名毎の評価（" + data(2)

            Outfile = writetext
            fh = FreeFile()
            FileOpen(fh, readtext, OpenMode.Input, OpenAccess.Read)
            Try
            ' First pass: builds the list of distinct system numbers, in the order they first
            ' appear.
            Do Until EOF(fh)
                linetext = LineInput(fh)
                stSeparate = ","
                ' The array is cleared before each split so that fields left over from a longer
                ' previous line cannot be read as this line's fields 7–13.
                System.Array.Clear(data, 0, data.Length)
                token(linetext, stSeparate, data, datacount)
                If IsNumeric(data(7)) And IsNumeric(data(8)) And IsNumeric(data(9)) Then
                    searchflag = False
                    For searchcount = 0 To SystemEvaluationIndividualCount
                        If SystemEvaluationIndividualNumber(searchcount) = CInt(data(9)) Then
                            searchflag = True
                            Exit For
                        End If
                    Next
                    If searchflag Then
                    Else
                        ' New system number: it goes into the next free slot, and the count grows
                        ' by one.
                        SystemEvaluationIndividualNumber(SystemEvaluationIndividualCount) = CInt(data(9))
                        SystemEvaluationIndividualCount = SystemEvaluationIndividualCount + 1
                    End If
                Else
                End If
            Loop
            Finally
            FileClose(fh)
            End Try
            ' Sorts all 100 slots. Real numbers below 9999 end up in the first
            ' SystemEvaluationIndividualCount slots in ascending order, with the 9999 fillers
            ' after them, so the output rows are ordered by system number.
            System.Array.Sort(SystemEvaluationIndividualNumber)

            For count = 0 To SystemEvaluationIndividualCount - 1
                SystemEvaluationIndividual(count).Systemno = SystemEvaluationIndividualNumber(count)
            Next


            ' Second pass over the same file: adds each valid row into the totals of its system.
            fh = FreeFile()
            FileOpen(fh, readtext, OpenMode.Input, OpenAccess.Read)

            Do Until EOF(fh)
                linetext = LineInput(fh)
                stSeparate = ","
                System.Array.Clear(data, 0, data.Length)
                token(linetext, stSeparate, data, datacount)
                If IsNumeric(data(7)) And IsNumeric(data(8)) And IsNumeric(data(9)) Then

                    ' Finds the slot whose Systemno matches this row's field 9. Every such number
                    ' was recorded in the first pass.
                    For searchcount = 0 To SystemEvaluationIndividualCount - 1
                        If SystemEvaluationIndividual(searchcount).Systemno = CInt(data(9)) Then
                            Exit For
                        End If
                    Next


                    ' Name and overview come from the last row seen for that system.
                    SystemEvaluationIndividual(searchcount).Systemname = data(12)
                    SystemEvaluationIndividual(searchcount).Systemoverview = data(13)

                    ' A row is classified by the sign of field 8, but the counters add the row's
                    ' quantity (field 7), not 1. Example rows (qty 2, +500), (qty 1, −200), (qty
                    ' 3, 0) give wins 2, losses 1, draws 3. Totalprofit is 500 and Totalloss is
                    ' −200, so Totalloss stays negative.
                    If CInt(data(8)) > 0 Then
                        SystemEvaluationIndividual(searchcount).Winnumber = SystemEvaluationIndividual(searchcount).Winnumber + CInt(data(7))
                        SystemEvaluationIndividual(searchcount).Totalprofit = SystemEvaluationIndividual(searchcount).Totalprofit + CInt(data(8))
                    Else
                        If CInt(data(8)) = 0 Then
                            SystemEvaluationIndividual(searchcount).Evennumber = SystemEvaluationIndividual(searchcount).Evennumber + CInt(data(7))
                        Else
                            SystemEvaluationIndividual(searchcount).Losingnumber = SystemEvaluationIndividual(searchcount).Losingnumber + CInt(data(7))
                            SystemEvaluationIndividual(searchcount).Totalloss = SystemEvaluationIndividual(searchcount).Totalloss + CInt(data(8))
                        End If
                    End If

                    ' These totals take every row whatever its sign. For the example: trade count
                    ' 6, profit and loss 300.
                    SystemEvaluationIndividual(searchcount).Buysellnumber = SystemEvaluationIndividual(searchcount).Buysellnumber + CInt(data(7))
                    SystemEvaluationIndividual(searchcount).Profitandloss = SystemEvaluationIndividual(searchcount).Profitandloss + CInt(data(8))

                Else
                End If
            Loop

            FileClose(fh)


            outfh = FreeFile()
            ' Opens the output file for Output, so an existing file of that name is replaced.
            FileOpen(outfh, writetext, OpenMode.Output, OpenAccess.Write)

            writetext = "システム番号,システム名,売買数量,勝ち数,負け数,分け数,勝率,総利益,総損失,損益,プロフィットファクター,システム概要"
            PrintLine(outfh, writetext)

            For count = 0 To SystemEvaluationIndividualCount - 1
                ' The profit factor is |Totalprofit / Totalloss|, passed to fncFourdownFiveup with
                ' 3. Example: |500 / −200| = 2.5. A system with no losses gets 9999 instead of a
                ' division by zero.
                If SystemEvaluationIndividual(count).Totalloss = 0 Then
                    SystemEvaluationIndividual(count).Profitfactor = 9999
                Else
                    SystemEvaluationIndividual(count).Profitfactor = fncFourdownFiveup(CDec(Math.Abs(SystemEvaluationIndividual(count).Totalprofit / SystemEvaluationIndividual(count).Totalloss)), 3)
                End If
                ' The win rate ignores draws: wins / (wins + losses) × 100, so 2/(2+1)×100 =
                ' 66.66… before fncFourdownFiveup with 3. It is 0 when there are no wins or
                ' losses.
                If SystemEvaluationIndividual(count).Winnumber + SystemEvaluationIndividual(count).Losingnumber = 0 Then
                    SystemEvaluationIndividual(count).Winningpercentage = 0
                Else
                    SystemEvaluationIndividual(count).Winningpercentage = fncFourdownFiveup(CDec(SystemEvaluationIndividual(count).Winnumber / (SystemEvaluationIndividual(count).Winnumber + SystemEvaluationIndividual(count).Losingnumber) * 100), 3)
                End If

                ' Column order must match the header written above. Name and overview are written
                ' without quoting, so a comma in them shifts the later columns.
                writetext = CStr(SystemEvaluationIndividual(count).Systemno) & "," & SystemEvaluationIndividual(count).Systemname & "," & CStr(SystemEvaluationIndividual(count).Buysellnumber) & "," & CStr(SystemEvaluationIndividual(count).Winnumber) & "," & CStr(SystemEvaluationIndividual(count).Losingnumber) & "," & CStr(SystemEvaluationIndividual(count).Evennumber) & "," & CStr(SystemEvaluationIndividual(count).Winningpercentage) & "," & CStr(SystemEvaluationIndividual(count).Totalprofit) & "," & CStr(SystemEvaluationIndividual(count).Totalloss) & "," & CStr(SystemEvaluationIndividual(count).Profitandloss) & "," & CStr(SystemEvaluationIndividual(count).Profitfactor) & "," & SystemEvaluationIndividual(count).Systemoverview

                PrintLine(outfh, writetext)
            Next

            FileClose(outfh)
        Else

        End If
    End Sub
	
	''' <summary>
	''' Passes both arguments ByRef straight on to Process, so any change Process makes to them
	''' reaches this method's caller.
	''' </summary>
	Private Sub Encipher(ByRef text_Renamed As String, ByRef analysisid As String)
		
		Process(text_Renamed, analysisid)
		
	End Sub
	
	
    ''' <summary>
    ''' Issues a GET to strURI with the shared Cookie container and leaves the decoded body in
    ''' Module1.ObjWebResponse. oHttpStatus is True only when that body is non-empty; an empty
    ''' successful body counts as a failure. On failure, ObjWebResponse receives the error report
    ''' text instead. statusid names the request in log file names and drives the repeat-call guard.
    ''' </summary>
    Private Sub GetoHttp(ByRef strURI As String, ByRef statusid As String)
        Dim objWinHttpReq As System.Net.HttpWebRequest
        Dim objWin As System.Net.HttpWebResponse
        Dim strResponse As String
        Dim text_Renamed As String
        Dim stream As System.IO.Stream
        Dim sr As System.IO.StreamReader
        Dim filepath As String
        Dim fh As Integer
        Dim PostErrReturn As String
        Dim retern() As String
        Dim number As Short
        Dim datestr As String
        Dim timestr As String
        Dim charsetname As String
        Dim utf8Bytes() As Byte



        ' Both results are reset before anything else, so an early return or a failed request
        ' leaves oHttpStatus False.
        oHttpStatus = False
        Module1.ObjWebResponse = ""
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12   'Tls12対応(2019.2.20)
        PostErrReturn = ""
        ' Consecutive calls with the same statusid are counted. The 11th such call in a row and
        ' every later one returns here without a request or error report. At the 101st,
        ' Application.Exit is called and the call returns without sending the request.
        If statusid = BeforeStatusid Then
            SameBeforeStatusidCount = SameBeforeStatusidCount + 1
            If SameBeforeStatusidCount >= 100 Then
                Application.Exit()
                Exit Sub
            ElseIf SameBeforeStatusidCount >= 10 Then
                Exit Sub
            End If
        Else
            SameBeforeStatusidCount = 0
        End If

        Try

            ' WebRequest.Create returns HttpWebRequest for http and https addresses. A malformed
            ' address throws UriFormatException, which is caught below.
            objWinHttpReq = System.Net.WebRequest.Create(strURI)
            objWinHttpReq.UserAgent = "Mozilla/5.0 (Windows NT 10.0; WOW64; Trident/7.0; rv:11.0) like Gecko"  '(Chrome以外のブラウザを演じる必要は無し)
            objWinHttpReq.Method = "GET"
            objWinHttpReq.CookieContainer = Cookie
            ' The counter grows before the response is awaited, so failed requests are numbered
            ' too. The same number appears in error texts and log file names.
            GetPostoHttpCount = GetPostoHttpCount + 1
            objWin = objWinHttpReq.GetResponse
            stream = objWin.GetResponseStream
            ' The whole body is buffered as bytes so its encoding can be guessed before any text
            ' is decoded; the network stream cannot be read a second time.
            utf8Bytes = fncWebReadAllBytes(stream)
            charsetname = fncWebGuessEncoding(utf8Bytes)

            ' 再度Responseストリームからバイトデータを読み取り、読み込んだ文字コードを元に通常の文字列（文字化けしない）を取り出します
            stream = New System.IO.MemoryStream(utf8Bytes)
            sr = New System.IO.StreamReader(stream, System.Text.Encoding.GetEncoding(charsetname))
            Module1.ObjWebResponse = sr.ReadToEnd
        Catch ex As System.Net.WebException
            ' Closing an attached error response releases its connection.
            If ex.Response IsNot Nothing Then ex.Response.Close()
            PostErrReturn = "  GetPostカウント:" & Format(GetPostoHttpCount, "0000000") & vbNewLine & _
                            "  strURI:" & strURI & vbNewLine & _
                            "  WebExcp:Message - " & ex.Message & vbNewLine & _
                            "  WebExcp:HelpLink - " & ex.HelpLink & vbNewLine & _
                            "  WebExcp:Source - " & ex.Source & vbNewLine & _
                            "  WebExcp:StackTrace - " & ex.StackTrace & vbNewLine & _
                            "  WebExcp:TargetSite - " & ex.TargetSite.ToString()
        Catch ex As UriFormatException
            PostErrReturn = "  GetPostカウント:" & Format(GetPostoHttpCount, "0000000") & vbNewLine & _
                            "  strURI:" & strURI & vbNewLine & _
                            "  UriExcp:Message - " & ex.Message & vbNewLine & _
                            "  UriExcp:HelpLink - " & ex.HelpLink & vbNewLine & _
                            "  UriExcp:Source - " & ex.Source & vbNewLine & _
                            "  UriExcp:StackTrace - " & ex.StackTrace & vbNewLine & _
                            "  UriExcp:TargetSite - " & ex.TargetSite.ToString()
        Catch ex As Exception
            PostErrReturn = "  GetPostカウント:" & Format(GetPostoHttpCount, "0000000") & vbNewLine & _
                            "  strURI:" & strURI & vbNewLine & _
                            "  Excp:Message - " & ex.Message & vbNewLine & _
                            "  Excp:HelpLink - " & ex.HelpLink & vbNewLine & _
                            "  Excp:Source - " & ex.Source & vbNewLine & _
                            "  Excp:StackTrace - " & ex.StackTrace & vbNewLine & _
                            "  Excp:TargetSite - " & ex.TargetSite.ToString()
        Finally
            ' objWin is still Nothing when GetResponse threw, so only a received response is
            ' closed.
            If objWin IsNot Nothing Then objWin.Close()
        End Try

        ' Set only after a request was attempted, so the next call's repeat check compares against
        ' this one.
        BeforeStatusid = statusid


        text_Renamed = fncFromHtmlToText(ObjWebResponse)


        _oHttpResponse_RichTextBox_0.Text = ObjWebResponse
        _oHttpResponse_RichTextBox_1.Text = text_Renamed
        _oHttpResponse_RichTextBox_2.Text = strURI

        ' An empty body is treated as failure, and the error text takes its place so callers
        ' reading ObjWebResponse see why.
        If Len(ObjWebResponse) = 0 Then
            ObjWebResponse = PostErrReturn
        Else
            oHttpStatus = True
        End If

        ' When OutprintResponse is set, each call writes the body (or error text) and the URI into
        ' per-day folders named "yyyyMMdd_companyid" under apppath\Response. The files inside are
        ' prefixed H or P and carry the time, request count and statusid. CreateDirectory also
        ' makes any missing parent folders.
        If OutprintResponse Then
            datestr = Format(fncTickDateTime, "yyyyMMdd") + "_" + CStr(calvafencompanyid)
            timestr = Format(fncTickDateTime, "HHmmss")


            If Not System.IO.Directory.Exists(apppath + "Response\" + datestr + "\Html") Then
                System.IO.Directory.CreateDirectory(apppath + "Response\" + datestr + "\Html")
            Else
            End If
            If Not System.IO.Directory.Exists(apppath + "Response\" + datestr + "\Parm") Then
                System.IO.Directory.CreateDirectory(apppath + "Response\" + datestr + "\Parm")
            Else
            End If

            fh = FreeFile()
            filepath = apppath + "Response\" + datestr + "\Html\" + "H" + datestr + "_" + timestr + "_" + CStr(GetPostoHttpCount) + "_" + statusid + ".html"
            FileOpen(fh, filepath, OpenMode.Output, OpenAccess.Write)
            PrintLine(fh, ObjWebResponse)
            FileClose(fh)


            ' The plain-text conversion is saved only for administrators, in a third Text folder.
            If administratorpasscheck Then
                If Not System.IO.Directory.Exists(apppath + "Response\" + datestr + "\Text") Then
                    System.IO.Directory.CreateDirectory(apppath + "Response\" + datestr + "\Text")
                Else
                End If
                fh = FreeFile()
                filepath = apppath + "Response\" + datestr + "\Text\" + "T" + datestr + "_" + timestr + "_" + CStr(GetPostoHttpCount) + "_" + statusid + ".txt"
                FileOpen(fh, filepath, OpenMode.Output, OpenAccess.Write)
                PrintLine(fh, text_Renamed)
                FileClose(fh)
            End If

            fh = FreeFile()
            filepath = apppath + "Response\" + datestr + "\Parm\" + "P" + datestr + "_" + timestr + "_" + CStr(GetPostoHttpCount) + "_" + statusid + ".txt"
            FileOpen(fh, filepath, OpenMode.Output, OpenAccess.Write)
            PrintLine(fh, strURI)
            FileClose(fh)

        End If

        ' Failure handling: administrators get an error mail, and every user gets a blocking
        ' message box. The wording depends on whether the previous failure was less than 5 minutes
        ' ago.
        If oHttpStatus = False Then
            If administratorpasscheck Then
                GetPostError = GetPostError + 1
                ' A second failure within 5 minutes of the last one asks for a restart instead of
                ' a re-login. Company ids 1–4 pick the brokerage name, and any other id falls back
                ' to the same text as 1.
                If DateAdd(Microsoft.VisualBasic.DateInterval.Minute, 5, GetPostErrDateTime) >= Now Then
                    If calvafencompanyid = 1 Then
                        text_Renamed = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再起動が必要です。（楽天証券： " & My.Computer.Name & "）"
                    ElseIf calvafencompanyid = 2 Then
                        text_Renamed = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再起動が必要です。（松井証券： " & My.Computer.Name & "）"
                    ElseIf calvafencompanyid = 3 Then
                        text_Renamed = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再起動が必要です。（野村ネット証券： " & My.Computer.Name & "）"
                    ElseIf calvafencompanyid = 4 Then
                        text_Renamed = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再起動が必要です。（カブドットコム証券： " & My.Computer.Name & "）"
                    Else
                        text_Renamed = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再起動が必要です。（楽天証券： " & My.Computer.Name & "）"
                    End If
                Else
                    If calvafencompanyid = 1 Then
                        text_Renamed = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再ログインが必要です。（楽天証券： " & My.Computer.Name & "）"
                    ElseIf calvafencompanyid = 2 Then
                        text_Renamed = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再ログインが必要です。（松井証券： " & My.Computer.Name & "）"
                    ElseIf calvafencompanyid = 3 Then
                        text_Renamed = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再ログインが必要です。（野村ネット証券： " & My.Computer.Name & "）"
                    ElseIf calvafencompanyid = 4 Then
                        text_Renamed = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再ログインが必要です。（カブドットコム証券： " & My.Computer.Name & "）"
                    Else
                        text_Renamed = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再ログインが必要です。（楽天証券： " & My.Computer.Name & "）"
                    End If
                End If
                Dim stErrText As String
                Dim i As Integer
                Dim ReturnCode As Integer
                stErrText = text_Renamed & vbNewLine & PostErrReturn
                ' Sends the mail up to 5 times, waiting 500 ms after each nonzero ReturnCode. Once
                ' GetPostError exceeds 10 no mail is sent, ReturnCode stays 0, and the loop ends
                ' at once.
                For i = 1 To 5
                    ReturnCode = 0
                    If GetPostError > 10 Then
                    Else
                        Call Contract_Mail_Send2(text_Renamed, stErrText, ReturnCode)
                    End If
                    If ReturnCode = 0 Then
                        Exit For
                    Else
                        System.Threading.Thread.Sleep(500)
                    End If
                Next
            End If

            ' The same 5-minute test picks the message box title that asks for a restart.
            If DateAdd(Microsoft.VisualBasic.DateInterval.Minute, 5, GetPostErrDateTime) >= Now Then
                If calvafencompanyid = 1 Then
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（楽天証券）", MsgBoxStyle.Critical, "株てくおーと（再起動：ＧｅｔまたはＰｏｓｔエラー）")
                ElseIf calvafencompanyid = 2 Then
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（松井証券）", MsgBoxStyle.Critical, "株てくおーと（再起動：ＧｅｔまたはＰｏｓｔエラー）")
                ElseIf calvafencompanyid = 3 Then
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（野村ネット証券）", MsgBoxStyle.Critical, "株てくおーと（再起動：ＧｅｔまたはＰｏｓｔエラー）")
                ElseIf calvafencompanyid = 4 Then
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（カブドットコム証券）", MsgBoxStyle.Critical, "株てくおーと（再起動：ＧｅｔまたはＰｏｓｔエラー）")
                Else
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（楽天証券）", MsgBoxStyle.Critical, "株てくおーと（再起動：ＧｅｔまたはＰｏｓｔエラー）")
                End If
            Else
                If calvafencompanyid = 1 Then
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（楽天証券）", MsgBoxStyle.Critical, "株てくおーと（ＧｅｔまたはＰｏｓｔエラー）")
                ElseIf calvafencompanyid = 2 Then
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（松井証券）", MsgBoxStyle.Critical, "株てくおーと（ＧｅｔまたはＰｏｓｔエラー）")
                ElseIf calvafencompanyid = 3 Then
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（野村ネット証券）", MsgBoxStyle.Critical, "株てくおーと（ＧｅｔまたはＰｏｓｔエラー）")
                ElseIf calvafencompanyid = 4 Then
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（カブドットコム証券）", MsgBoxStyle.Critical, "株てくおーと（ＧｅｔまたはＰｏｓｔエラー）")
                Else
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（楽天証券）", MsgBoxStyle.Critical, "株てくおーと（ＧｅｔまたはＰｏｓｔエラー）")
                End If
            End If
            ' Recorded last, so the next failure measures its 5-minute window from this one.
            GetPostErrDateTime = Now
        Else
        End If

    End Sub

    'パフォーマンス測定（処理時間）
    Private Sub GetProcessTime(ByRef id As Short, ByRef title As String, ByRef StartEndId As Short)

        'パフォーマンス測定（処理時間）
        Dim fh As Integer
        Dim db_name As String
        Dim datestring As String
        Dim getprocesstimestring As String

        Dim ProcessTimeDateDT As Date

        '-------------------------------------------------------
        ' パフォーマンス測定（処理時間）のスタート時刻を取得
        '
        '-------------------------------------------------------
        If administratorpasscheck Then
            ' Administrator only. StartEndId 0 stores the start tick for slot id; any other value
            ' appends the elapsed milliseconds since that stored tick. A start call with the same
            ' id must come first, or the stored tick is stale or zero.
            If StartEndId = 0 Then
                StartTimeGetTime(id) = timeGetTime()
            Else
                '-------------------------------------------------------
                ' パフォーマンス測定（処理時間）＞
                '
                '-------------------------------------------------------

                fh = FreeFile()
                db_name = apppath & "パフォーマンス測定（処理時間）.txt"
                FileOpen(fh, db_name, OpenMode.Append, OpenAccess.Write)

                datestring = Format(Now, "yyyy/MM/dd HH:mm:ss")

                ' Example line: "yyyy/MM/dd HH:mm:ss  3  title  125  ミリ秒", where 125 is
                ' timeGetTime() at the end minus the tick stored for id 3.
                getprocesstimestring = datestring & "  " & CStr(id) & "  " & title & "  " & CStr(timeGetTime() - StartTimeGetTime(id)) & "  ミリ秒"

                PrintLine(fh, getprocesstimestring)

                FileClose(fh)
            End If
        Else
        End If

    End Sub

    ''' <summary>
    ''' Appends one trace line for administrators only; nothing is written otherwise.
    ''' </summary>
    Private Sub PutModuleTrace(ByRef ModuleName As String, ByRef Item As String, ByRef Value As String)

        'パフォーマンス測定（処理時間）
        Dim fh As Integer
        Dim db_name As String
        Dim datestring As String
        Dim getprocesstimestring As String

        Dim ProcessTimeDateDT As Date

        '-------------------------------------------------------
        ' パフォーマンス測定（処理時間）＞
        '
        '-------------------------------------------------------
        If administratorpasscheck Then

            fh = FreeFile()
            ' One file per CalvafencompanyidCharacter and day of fncTickDateTime, appended as
            ' "time,module,item,value". A comma inside a value shifts the columns.
            db_name = apppath & "Calvafen_ModuleTrace_" & CalvafencompanyidCharacter & Format(fncTickDateTime, "yyyyMMdd") & ".txt"
            FileOpen(fh, db_name, OpenMode.Append, OpenAccess.Write)

            ' The time column uses fncTickDateTime, the same clock as the file name, not Now.
            datestring = Format(fncTickDateTime, "HH:mm:ss")

            getprocesstimestring = datestring & "," & ModuleName & "," & Item & "," & Value

            PrintLine(fh, getprocesstimestring)

            FileClose(fh)
        Else
        End If

    End Sub

    '/**********************************************************************************
    ' * 
    ' *  関数   名 : subRefresh13
    ' * 
    ' *  処理内容 : 最新の銘柄コードを再取得し、テキストボックスの値と入れ替えます
    ' * 
    ' *  戻り値     : 
    ' * 
    ' * 
    ' *  備考 : システムの概要
    ' * 
    ' **********************************************************************************
    Private Sub subRefresh13()
        ' The button stays disabled while the search runs, so extra clicks cannot start a second
        ' search.
        refresh_Command.Enabled = False
        ' Only a numeric code of exactly 4 characters, such as "1234", triggers the search;
        ' anything else does nothing.
        If IsNumeric(meigara_code.Text) And Len(meigara_code.Text) = 4 Then
            Call subSearch13(meigara_code.Text)
        Else
        End If

        refresh_Command.Enabled = True
    End Sub

    '/**********************************************************************************
    ' * 
    ' *  関数   名 : subRefresh14
    ' * 
    ' *  処理内容 : 最新の銘柄コードを再取得し、テキストボックスの値と入れ替えます
    ' * 
    ' *  戻り値     : 
    ' * 
    ' * 
    ' *  備考 : システムの概要
    ' * 
    ' **********************************************************************************
    Private Sub subRefresh14()
        refresh_Command.Enabled = False

        ' Either state of Deal_Option(2) leads to the same 4-character numeric check and the same
        ' subSearch14 call.
        If Deal_Option(2).Checked = True Then
            If IsNumeric(meigara_code.Text) And Len(meigara_code.Text) = 4 Then
                Call subSearch14(meigara_code.Text)
            Else
            End If

        Else
            'テキストボックスが数字かつ、4桁の場合
            If IsNumeric(meigara_code.Text) And Len(meigara_code.Text) = 4 Then
                Call subSearch14(meigara_code.Text)
            Else
            End If
        End If

        refresh_Command.Enabled = True
    End Sub

    ''' <summary>
    ''' Splits text_Renamed at each occurrence of separate into retern(1..number); retern(0) is
    ''' untouched. Example with "a,b,c" and ",": the first comma at 2 gives retern(1)="a"; the next
    ''' comma at 4 gives retern(2)="b". After the loop, retern(3)=Right(text, 5−4)="c" and number=3.
    ''' Empty text gives number=1 and retern(1)="". retern must have at least as many slots as there
    ''' are fields.
    ''' </summary>
    Private Sub token(ByRef text_Renamed As String, ByRef separate As String, ByRef retern() As String, ByRef number As Short)
        Dim text2 As Integer
        Dim Counter As Integer

        number = 1
        text2 = 0
        Counter = InStr(text_Renamed, separate)

        ' text2 holds the position of the previous separator. Each field is the text between it
        ' and the next separator, and the search resumes one character after it.
        Do While Counter <> 0
            retern(number) = Mid(text_Renamed, text2 + 1, Counter - text2 - 1)
            text2 = Counter

            Counter = InStr(text2 + 1, text_Renamed, separate)
            number = number + 1
        Loop

        ' Whatever follows the last separator, possibly "", becomes the final field, so n
        ' separators always give n+1 fields.
        retern(number) = Microsoft.VisualBasic.Right(text_Renamed, Len(text_Renamed) - text2)
    End Sub
    ''' <summary>
    ''' Rebuilds the type, name and value attributes of a tag as key=&lt;sep&gt;text&lt;sep&gt;
    ''' entries in retern. Example: &lt;input type="hidden" name="id" value="42"&gt; with separator
    ''' " gives type="hidden", name="id" and value="42" in retern(1..3), leaving number=4, one past
    ''' the last entry. With no match at all, retern(1) keeps the whole input.
    ''' </summary>
    Private Sub fnchidden(ByRef text_Renamed As String, ByRef separate As String, ByRef retern() As String, ByRef number As Short)
        Dim wd(1000) As String
        Dim str2 As String
        Dim cnt As Short
        Dim m As System.Text.RegularExpressions.Match


        number = 1
        retern(number) = text_Renamed

        ' Without a leading ".*", this pattern captures from the first "type=". The name and value
        ' patterns start with a greedy ".*", so they capture from the last occurrence of their
        ' key.
        m = System.Text.RegularExpressions.Regex.Match(text_Renamed, "type=(.*)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        If m.Success Then
            str2 = m.Result("$1")
            ' wd(2) is the text between the first and second separator after the key; it is
            ' emptied before the name and value calls, so an unquoted value gives "".
            token(str2, separate, wd, cnt)
            retern(number) = "type=" + separate + wd(2) + separate
            number = number + 1
        Else
        End If

        ' If type was absent, this entry overwrites retern(1), which still held the whole input
        ' text.
        m = System.Text.RegularExpressions.Regex.Match(text_Renamed, ".*name=(.*)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        If m.Success Then
            str2 = m.Result("$1")
            wd(2) = ""
            token(str2, separate, wd, cnt)
            retern(number) = "name=" + separate + wd(2) + separate
            number = number + 1
        Else
        End If

        m = System.Text.RegularExpressions.Regex.Match(text_Renamed, ".*value=(.*)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        If m.Success Then
            str2 = m.Result("$1")
            wd(2) = ""
            token(str2, separate, wd, cnt)
            retern(number) = "value=" + separate + wd(2) + separate
            number = number + 1
        Else
        End If

    End Sub
End Class
