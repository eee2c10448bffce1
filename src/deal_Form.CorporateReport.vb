Option Strict Off
Option Explicit On
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 四季報: for every issue of the analysis program's list (ktec.sys), the company report of broker
    ''' 1's member site, after ログイン２. The issue page's form (QuarterlyReportId) is posted for its
    ''' 四季報 page, whose 業績・株主構成 link gives the report; the report's records go to five files
    ''' in apppath, one line per issue, written anew on each run.
    ''' </summary>
    Private Sub CorporateReport()
        Dim i As Integer
        Dim j As Integer
        Dim meigaracode As String
        Dim meigara As String
        Dim strURI As String
        Dim sendparm As String
        Dim reporturl As String
        Dim statusid As String
        Dim FileHandle(5) As Integer
        Dim FileName(5) As String
        Dim record(5) As String

        ' 業績, cash flow and shareholders, balance sheet, company URL, capital changes.
        FileName(1) = apppath & "四季報_業績.txt"
        FileName(2) = apppath & "四季報_キャッシュフロー・株主.txt"
        FileName(3) = apppath & "四季報_財務.txt"
        FileName(4) = apppath & "四季報_URL.txt"
        FileName(5) = apppath & "四季報_資本異動.txt"
        For j = 1 To 5
            FileHandle(j) = FreeFile()
            FileOpen(FileHandle(j), FileName(j), OpenMode.Output, OpenAccess.Write)
        Next

        Call ktecsystem()

        For i = 1 To systemcount
            meigaracode = CStr(system_Renamed(i).meigaracode)
            If searchmeigaraidx(system_Renamed(i).meigaracode) <> -999 Then
                meigara = searchmeigarax
            Else
                meigara = ""
            End If

            ' The issue page of the member site, in the session of ログイン２.
            statusid = "四季報銘柄"
            strURI = BrokerUrl(1) & "/oms/stock?code=" & meigaracode & "&BV_SessionID=" & SessionID
            Call GetoHttp(strURI, statusid)

            statusid = "四季報"
            sendparm = fncMakeSendParm(ObjWebResponse, QuarterlyReportId)
            strURI = BrokerUrl(1) & "/oms/shikiho"
            Call PostoHttp(strURI, sendparm, statusid)

            ' An issue whose 四季報 page has no report link gets no records.
            reporturl = fncGetCorporateReportUrl(ObjWebResponse)
            If reporturl <> "" Then
                statusid = "四季報業績"
                strURI = BrokerUrl(1) & "/oms" & reporturl
                Call GetoHttp(strURI, statusid)

                ' The report comes in two layouts: rows headed by subcate_title cells, or by pt2 cells.
                If InStr(ObjWebResponse, "subcate_title") > 0 Then
                    record(1) = fncGetCorporateReport11(ObjWebResponse, meigaracode)
                    record(4) = fncGetCorporateReport12(ObjWebResponse, meigaracode, meigara)
                    record(5) = fncGetCorporateReport13(ObjWebResponse, meigaracode)
                Else
                    record(1) = fncGetCorporateReport(ObjWebResponse, meigaracode)
                    record(4) = fncGetCorporateReport2(ObjWebResponse, meigaracode, meigara)
                    record(5) = fncGetCorporateReport3(ObjWebResponse, meigaracode)
                End If
                record(2) = fncGetCorporateReport0(ObjWebResponse, meigaracode, meigara)
                record(3) = fncGetCorporateReport4(ObjWebResponse, meigaracode, meigara)
                For j = 1 To 5
                    PrintLine(FileHandle(j), record(j))
                Next
            End If
        Next

        For j = 1 To 5
            FileClose(FileHandle(j))
        Next
    End Sub

    ''' <summary>
    ''' Double-clicking the notice price box copies the watched price into it with CR, LF and Tab
    ''' removed: the rate (_uri_Text_8) when the notice watches the exchange rate, else the current
    ''' price (_kakaku_Text_3).
    ''' </summary>
    Private Sub TargetPriceTextBox_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TargetPriceTextBox.DoubleClick
        Dim tmptext As String
        Dim tmptext2 As String

        If ExchangekCheck = True Then
            tmptext = fncchardel(_uri_Text_8.Text, vbCr)
        Else
            tmptext = fncchardel(_kakaku_Text_3.Text, vbCr)
        End If
        tmptext2 = fncchardel(tmptext, vbLf)
        TargetPriceTextBox.Text = fncchardel(tmptext2, vbTab)
    End Sub

    ''' <summary>
    ''' Administrator Ctrl+Shift right click on ＦＸ（ＭＴ４）: asks for the MT4 symbols of the second
    ''' instrument (dollar, euro, Dow futures). An empty answer or Cancel keeps the old symbol.
    ''' </summary>
    Private Sub DDE_RadioButton2_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles DDE_RadioButton2.MouseDown
        Dim symble As String
        If administratorpasscheck Then
            If Control.ModifierKeys = (Keys.Control Or Keys.Shift) Then
                If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
                ElseIf eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
                    symble = InputBox("ＭＴ４のドル円のシンボルを入力して下さい。", "株てくおーと", fxsimbleusd)
                    If symble <> "" Then fxsimbleusd = symble
                    symble = InputBox("ＭＴ４のユーロ円のシンボルを入力して下さい。", "株てくおーと", fxsimbleeur)
                    If symble <> "" Then fxsimbleeur = symble
                    symble = InputBox("ＭＴ４のダウ先物のシンボルを入力して下さい。", "株てくおーと", fxsimbledj30m)
                    If symble <> "" Then fxsimbledj30m = symble
                End If
            End If
        Else
        End If
    End Sub
End Class
