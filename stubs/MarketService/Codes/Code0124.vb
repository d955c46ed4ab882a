' Stand-in service code 0124 (015 ucFundamantalRanking): the symbols of a group ranked by the growth of a reported
' figure over a period, from the statements of market.xml.

Partial Public Class Market
    ''' <summary>
    ''' Param "rankValue|period|groupId": NP (net profit, million Baht) or EPS (Baht); 3M, 6M, 9M or 12M; a market
    ''' (SET, mai), an index, a sector or an industry. Reply "symbol;prev;last;chg;%chg;asOfDate|…", highest %chg first:
    ''' last = the figure of the symbol's latest reported quarter, prev = that of the quarter the period before it
    ''' (%chg NaN when prev is 0), as of the latest quarter's end. WS_ERROR when no symbol of the group has both figures.
    ''' </summary>
    Private Function Code0124(ByVal Param As String) As String
        Dim parts() As String = Param.Split("|"c)
        If parts.Length <> 3 Then Return "WS_ERROR:Bad parameter " & Param
        Dim figure As String = parts(0).Trim().ToUpperInvariant()
        If figure <> "NP" AndAlso figure <> "EPS" Then Return "WS_ERROR:Unknown ranking " & parts(0)
        Dim months As Integer
        If Not Integer.TryParse(parts(1).Trim().TrimEnd("M"c, "m"c), months) OrElse months <= 0 OrElse months Mod 3 <> 0 Then Return "WS_ERROR:Bad period " & parts(1)
        Dim members As List(Of Stock) = Me.Stocks.Where(Function(s) String.Equals(s.Market, parts(2).Trim(), StringComparison.OrdinalIgnoreCase)).ToList()
        If members.Count = 0 Then
            Dim group As Group = Me.FindGroup(parts(2))
            If group Is Nothing Then Return "WS_ERROR:Unknown group " & parts(2)
            members = group.Members
        End If

        Dim rows As New List(Of KeyValuePair(Of Double, String))
        For Each stock As Stock In members
            Dim quarters As List(Of XElement) = Me.Xml.Root.Elements("statement").Where(Function(x) Attr(x, "symbol") = stock.Symbol) _
                .OrderByDescending(Function(x) Num(x, "year") * 10 + Num(x, "quarter")).ToList()
            If quarters.Count <= months \ 3 Then Continue For
            Dim value As Func(Of XElement, Double) = Function(x) If(figure = "NP", Num(x, "netIncome"), Me.EarningsPerShare(stock, Num(x, "netIncome")))
            Dim last As Double = value(quarters(0))
            Dim prev As Double = value(quarters(months \ 3))
            Dim perChg As Double = If(prev = 0, Double.NaN, (last - prev) / Math.Abs(prev) * 100)
            Dim asOf As String = New Date(CInt(Num(quarters(0), "year")), CInt(Num(quarters(0), "quarter")) * 3, 1).AddMonths(1).AddDays(-1) _
                .ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            rows.Add(New KeyValuePair(Of Double, String)(If(Double.IsNaN(perChg), Double.MinValue, perChg),
                String.Join(";", stock.Symbol, Fmt(prev, 3), Fmt(last, 3), Fmt(last - prev, 3), If(Double.IsNaN(perChg), "NaN", Fmt(perChg)), asOf)))
        Next
        If rows.Count = 0 Then Return "WS_ERROR:No data for " & parts(2)
        Return String.Join("|", rows.OrderByDescending(Function(r) r.Key).Select(Function(r) r.Value))
    End Function
End Class
