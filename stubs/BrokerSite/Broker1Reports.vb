
''' <summary>
''' Broker 1's 四季報 (company report) pages under /oms/, which the program's 四季報 button reads
''' after ログイン２: the issue page with its report form, the 四季報 page with the 業績・株主構成 link,
''' and the report. Their figures are the data file's "report" lines (layout below), read again on
''' each request from the file named on the stand-in's command line:
'''   report CODE 業績 PERIOD SALES OPERATING ORDINARY NET EPS   (PERIOD like 連24.03, 会25.03予)
'''   report CODE CF OPERATING INVESTING FINANCING CASH          (each like 1163(921): this(last) year)
'''   report CODE 株主 FOREIGN FLOATING TRUSTS SPECIFIED           (percent)
'''   report CODE 財務 ASSETS EQUITY EQUITYRATIO CAPITAL RETAINED DEBT
'''   report CODE URL ADDRESS
'''   report CODE 資本異動 PERIOD CHANGE SHARES
''' </summary>
Partial Public Class Broker1
    ''' <summary>The form fields of the issue page's report form, as the site names them.</summary>
    Private Shared ReadOnly ReportFormFields As String() = {"stock_sec_code_mul", "exchange_code", "s_rkbn", "t_stock_sec", "t_business_type", "t_exchange_code", "t_display_select", "t_ref_from", "t_ref_to", "i_stock_sec_code1", "i_stock_sec_code2", "i_stock_sec_code3", "chk_code1", "chk_code2", "chk_code3", "seq_no", "sec_seq"}

    ''' <summary>A 四季報 page for a path under /oms/, else Nothing.</summary>
    Public Function ReportPage(ByVal request As SiteRequest) As String
        If request.Path = "/oms/stock" Then
            Dim quote = Site.Market.Find(request.Value("code"))
            If quote Is Nothing Then Return Html("銘柄検索", "<p>銘柄コードが正しくありません。</p>")
            Dim form As New StringBuilder()
            form.Append("<form name=""shikiho"" method=""post"" action=""/oms/shikiho"">" & vbLf)
            For Each name In ReportFormFields
                Dim value = If(name = "stock_sec_code_mul" OrElse name = "i_stock_sec_code1", quote.Code, If(name = "exchange_code" OrElse name = "t_exchange_code", "1", ""))
                form.Append("<input type=""hidden"" name=""" & name & """ value=""" & value & """>" & vbLf)
            Next
            form.Append("<input type=""submit"" value=""四季報"">" & vbLf & "</form>")
            Return Html(quote.Name & "（" & quote.Code & "）", "<p>現在値 " & quote.Price.ToString("#,0.##") & "</p>" & vbLf & form.ToString())
        ElseIf request.Path = "/oms/shikiho" AndAlso request.Method = "POST" Then
            Dim quote = Site.Market.Find(request.Form("stock_sec_code_mul"))
            If quote Is Nothing OrElse ReportFormFields.Any(Function(f) request.Form(f) Is Nothing) Then Return Html("四季報", "<p>銘柄を指定して下さい。</p>")
            Dim link = If(Rows(quote.Code, "業績").Any(), "<a href=""/oms/shikiho/report?code=" & quote.Code & """>業績・株主構成</a>", "")
            Return Html("四季報 " & quote.Name & "（" & quote.Code & "）", "<ul><li><a href=""/oms/shikiho/summary?code=" & quote.Code & """>概要</a></li><li>" & link & "</li></ul>")
        ElseIf request.Path = "/oms/shikiho/report" Then
            Dim code = request.Value("code")
            If Not Rows(code, "業績").Any() Then Return Nothing
            Return Html("業績・株主構成（" & code & "）", ReportTables(code))
        End If
        Return Nothing
    End Function

    Private Function ReportTables(ByVal code As String) As String
        Dim sb As New StringBuilder()
        sb.Append("<table class=""gyoseki"">" & vbLf & "<tr><th>決算期</th><th>売上高</th><th>営業利益</th><th>経常利益</th><th>純利益</th><th>1株益</th></tr>" & vbLf)
        For Each r In Rows(code, "業績")
            sb.Append("<tr><th class=""pt2"">" & r(0) & "</th>" & String.Concat(r.Skip(1).Select(Function(v) "<td>" & Number(v) & "</td>")) & "</tr>" & vbLf)
        Next
        sb.Append("</table>" & vbLf & "<table class=""cf"">" & vbLf)
        For Each r In Rows(code, "CF")
            Dim labels = {"営業CF", "投資CF", "財務CF", "現金等"}
            For i = 0 To 3
                sb.Append("<tr><th>" & labels(i) & "</th><td>" & r(i) & "</td></tr>" & vbLf)
            Next
        Next
        For Each r In Rows(code, "株主")
            sb.Append("<tr><th>株主</th><td>&lt;外国&gt;" & r(0) & "%&lt;浮動株&gt;" & r(1) & "%&lt;投信&gt;" & r(2) & "%&lt;特定株&gt;" & r(3) & "%</td></tr>" & vbLf)
        Next
        sb.Append("</table>" & vbLf & "<table class=""zaimu"">" & vbLf)
        For Each r In Rows(code, "財務")
            Dim labels = {"総資産", "自己資本", "自己資本比率", "資本金", "利益剰余金", "有利子負債"}
            For i = 0 To 5
                sb.Append("<tr><th>" & labels(i) & "</th><td>" & Number(r(i)) & If(i = 2, "%", "") & "</td></tr>" & vbLf)
            Next
        Next
        For Each r In Rows(code, "URL")
            sb.Append("<tr><th>ＵＲＬ</th><td><a href=""" & r(0) & """>" & r(0) & "</a></td></tr>" & vbLf)
        Next
        sb.Append("</table>" & vbLf & "<table class=""shihon"">" & vbLf & "<tr><th>年月</th><th>異動内容</th><th>株数</th></tr>" & vbLf)
        For Each r In Rows(code, "資本異動")
            sb.Append("<tr><td class=""align-l"">" & r(0) & "</td><td class=""align-r"">" & r(1) & "</td><td class=""align-r"">" & Number(r(2)) & "</td></tr>" & vbLf)
        Next
        sb.Append("</table>")
        Return sb.ToString()
    End Function

    ''' <summary>The values of the data file's report lines for an issue and section.</summary>
    Private Shared Function Rows(ByVal code As String, ByVal section As String) As List(Of String())
        Dim dataFile = Environment.GetCommandLineArgs()(2)
        Return File.ReadAllLines(dataFile, Encoding.UTF8).Select(Function(l) l.Split(CChar(vbTab))).Where(Function(f) f.Length > 3 AndAlso f(0) = "report" AndAlso f(1) = code AndAlso f(2) = section).Select(Function(f) f.Skip(3).ToArray()).ToList()
    End Function

    ''' <summary>A figure as the site prints it, with thousands separators.</summary>
    Private Shared Function Number(ByVal value As String) As String
        Dim d As Decimal
        If Not Decimal.TryParse(value, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, d) Then Return value
        Return d.ToString("#,0.###", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Html(ByVal title As String, ByVal body As String) As String
        Return "<html><head><title>" & title & "</title></head><body>" & vbLf & "<h1>" & title & "</h1>" & vbLf & body & vbLf & "</body></html>"
    End Function
End Class
