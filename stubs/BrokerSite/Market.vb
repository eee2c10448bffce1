
''' <summary>A price level of the order book.</summary>
Public Class Level
    Public Property Price As Decimal
    Public Property Quantity As Long
End Class

''' <summary>One issue's quote, as the data file gives it.</summary>
Public Class Quote
    Public Property Code As String
    Public Property Name As String
    ''' <summary>The exchanges it trades on, such as 東証 or 東証,名証.</summary>
    Public Property Markets As String()
    Public Property Open As Decimal
    Public Property High As Decimal
    Public Property Low As Decimal
    Public Property Price As Decimal
    Public Property Change As Decimal
    Public Property Volume As Long
    Public Property Unit As Integer
    Public Property LimitLow As Decimal
    Public Property LimitHigh As Decimal
    ''' <summary>Sell orders, best (lowest) first.</summary>
    Public Property Asks As New List(Of Level)
    ''' <summary>Buy orders, best (highest) first.</summary>
    Public Property Bids As New List(Of Level)
End Class

''' <summary>A position the account holds.</summary>
Public Class Holding
    Public Property Id As Integer
    Public Property Code As String
    ''' <summary>現物, 信用買, 信用売, 先物買 or 先物売.</summary>
    Public Property Kind As String
    ''' <summary>一般 or 特定.</summary>
    Public Property AccountType As String
    Public Property Quantity As Long
    ''' <summary>The part of Quantity that repay orders in the order list hold.</summary>
    Public Property Ordered As Long
    Public Property Price As Decimal
    Public Property OpenDate As Date

    Public ReadOnly Property Free As Long
        Get
            Return Quantity - Ordered
        End Get
    End Property
End Class

''' <summary>An order the account has placed and not yet had cancelled.</summary>
Public Class Order
    Public Property Id As Integer
    Public Property Code As String
    ''' <summary>買 or 売.</summary>
    Public Property Side As String
    ''' <summary>現物, 信用新規, 信用返済, 現引, 現渡, 先物新規 or 先物返済.</summary>
    Public Property Kind As String
    Public Property AccountType As String
    Public Property Quantity As Long
    ''' <summary>The limit price; 0 for a market order.</summary>
    Public Property Price As Decimal
    Public Property Placed As Date
    ''' <summary>The holding a repay order closes, else Nothing.</summary>
    Public Property Holding As Holding
    Public Property Status As String = "執行待ち"
End Class

''' <summary>One broker's account: buying power, holdings and orders, in memory.</summary>
Public Class Account
    Private nextId As Integer = 1000

    Public Sub New(ByVal market As Market, ByVal companyId As Integer)
        Me.Market = market
        Me.CompanyId = companyId
    End Sub

    Public ReadOnly Property Market As Market
    Public ReadOnly Property CompanyId As Integer
    Public Property BuyingPower As Decimal = 10000000D
    Public ReadOnly Property Holdings As New List(Of Holding)
    Public ReadOnly Property Orders As New List(Of Order)

    Public Function NewId() As Integer
        nextId += 1
        Return nextId
    End Function

    ''' <summary>A new order; its quantity must be a positive multiple of the issue's unit.</summary>
    Public Function PlaceOrder(ByVal code As String, ByVal side As String, ByVal kind As String, ByVal accountType As String, ByVal quantity As Long, ByVal price As Decimal) As Order
        Dim quote = Market.Find(code)
        If quote Is Nothing Then Throw New ArgumentException("銘柄コードが正しくありません。")
        If quantity <= 0 OrElse quantity Mod quote.Unit <> 0 Then Throw New ArgumentException("数量が正しくありません。")
        If price < 0 OrElse (price > 0 AndAlso (price < quote.LimitLow OrElse price > quote.LimitHigh)) Then Throw New ArgumentException("注文単価が値幅制限の範囲外です。")
        Dim order As New Order With {.Id = NewId(), .Code = code, .Side = side, .Kind = kind, .AccountType = accountType, .Quantity = quantity, .Price = price, .Placed = Date.Now}
        Orders.Add(order)
        Return order
    End Function

    ''' <summary>A repay order against a holding: it holds that much of the holding until it is cancelled.</summary>
    Public Function PlaceRepay(ByVal holding As Holding, ByVal side As String, ByVal kind As String, ByVal quantity As Long, ByVal price As Decimal) As Order
        If quantity <= 0 OrElse quantity > holding.Free Then Throw New ArgumentException("返済可能数量を超えています。")
        Dim order = PlaceOrder(holding.Code, side, kind, holding.AccountType, quantity, price)
        order.Holding = holding
        holding.Ordered += quantity
        Return order
    End Function

    Public Function FindOrder(ByVal id As Integer) As Order
        Return Orders.FirstOrDefault(Function(o) o.Id = id)
    End Function

    Public Function FindHolding(ByVal id As Integer) As Holding
        Return Holdings.FirstOrDefault(Function(h) h.Id = id)
    End Function

    ''' <summary>Removes an order; a repay order gives its quantity back to the holding.</summary>
    Public Sub Cancel(ByVal order As Order)
        Orders.Remove(order)
        If order.Holding IsNot Nothing Then order.Holding.Ordered -= order.Quantity
    End Sub
End Class

''' <summary>
''' The quotes and opening accounts from the data file (UTF-8, tab-separated, # comments), read
''' again whenever the file changes:
'''   quote CODE NAME MARKETS OPEN HIGH LOW PRICE CHANGE VOLUME UNIT LIMITLOW LIMITHIGH ASKS BIDS
'''     (MARKETS like 東証,名証; ASKS and BIDS like 1010:300,1020:500, best first)
'''   holding COMPANYID CODE KIND ACCOUNTTYPE QUANTITY PRICE yyyy/MM/dd
'''   power COMPANYID AMOUNT
''' </summary>
Public Class Market
    Private ReadOnly path As String
    Private readTime As Date
    Private ReadOnly quotes As New Dictionary(Of String, Quote)

    Public Sub New(ByVal path As String)
        Me.path = path
        Refresh()
    End Sub

    Public Function Find(ByVal code As String) As Quote
        Dim q As Quote = Nothing
        quotes.TryGetValue(If(code, "").Trim(), q)
        Return q
    End Function

    Public ReadOnly Property All As IEnumerable(Of Quote)
        Get
            Return quotes.Values
        End Get
    End Property

    Private Function Lines() As IEnumerable(Of String())
        Return File.ReadAllLines(path, Encoding.UTF8).Where(Function(l) l.Trim() <> "" AndAlso Not l.StartsWith("#")).Select(Function(l) l.Split(CChar(vbTab)))
    End Function

    ''' <summary>Reads the quotes again if the file changed since they were read.</summary>
    Public Sub Refresh()
        Dim stamp = File.GetLastWriteTimeUtc(path)
        If stamp = readTime Then Return
        readTime = stamp
        quotes.Clear()
        For Each f In Lines().Where(Function(x) x(0) = "quote")
            Dim q As New Quote With {
                .Code = f(1), .Name = f(2), .Markets = f(3).Split(","c),
                .Open = CDec(f(4)), .High = CDec(f(5)), .Low = CDec(f(6)), .Price = CDec(f(7)), .Change = CDec(f(8)),
                .Volume = CLng(f(9)), .Unit = CInt(f(10)), .LimitLow = CDec(f(11)), .LimitHigh = CDec(f(12))}
            If f.Length > 13 Then q.Asks = Levels(f(13))
            If f.Length > 14 Then q.Bids = Levels(f(14))
            quotes(q.Code) = q
        Next
    End Sub

    Private Shared Function Levels(ByVal text As String) As List(Of Level)
        Dim list As New List(Of Level)
        For Each pair In text.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim pq = pair.Split(":"c)
            list.Add(New Level With {.Price = CDec(pq(0)), .Quantity = CLng(pq(1))})
        Next
        Return list
    End Function

    ''' <summary>The opening holdings and buying power of each account.</summary>
    Public Sub Seed(ByVal accounts As Dictionary(Of Integer, Account))
        For Each f In Lines()
            If f(0) = "holding" Then
                Dim account = accounts(CInt(f(1)))
                account.Holdings.Add(New Holding With {.Id = account.NewId(), .Code = f(2), .Kind = f(3), .AccountType = f(4), .Quantity = CLng(f(5)), .Price = CDec(f(6)), .OpenDate = Date.ParseExact(f(7), "yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture)})
            ElseIf f(0) = "power" Then
                accounts(CInt(f(1))).BuyingPower = CDec(f(2))
            End If
        Next
    End Sub
End Class
