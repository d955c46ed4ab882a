' Stand-in service code 0127 (009 ucPercentNvdrTradeValueRanking): the symbols of a market ranked by the NVDR share of
' their trade value on a day, from market.xml.

Partial Public Class Market
    ''' <summary>
    ''' Param "MARKET|yyyy-MM-dd" ("" = the market's date). Reply "symbol;rank;last;ceiling;floor;chg;%chg;%nvdr;nvdr|…",
    ''' highest %nvdr first: nvdr = NVDR buy + sell value, %nvdr = nvdr / (2 × the symbol's trade value) × 100. On the
    ''' market's date the prices and trade value are the symbol's own (moved by the feed); on an earlier day they are the
    ''' day's close, previous close and value, and ceiling and floor are the previous close ± 30 %. "" when nothing was
    ''' traded through NVDRs that day.
    ''' </summary>
    Private Function Code0127(ByVal Param As String) As String
        Dim parts() As String = Param.Split("|"c)
        If parts.Length <> 2 Then Return "WS_ERROR:Bad parameter " & Param
        Dim day As String = If(parts(1).Trim() = "", Me.Date, parts(1).Trim())
        Dim rows As New List(Of KeyValuePair(Of Double, String))
        For Each x As XElement In Me.Xml.Root.Elements("nvdr").Where(Function(n) Attr(n, "date") = day)
            Dim stock As Stock = Me.FindStock(Attr(x, "symbol"))
            If stock Is Nothing OrElse Not String.Equals(stock.Market, parts(0).Trim(), StringComparison.OrdinalIgnoreCase) Then Continue For
            Dim last, prev, ceiling, floor, value As Double
            If day = Me.Date Then
                last = stock.Last : prev = stock.Prev : ceiling = stock.Ceiling : floor = stock.Floor : value = stock.Value
            Else
                last = Num(x, "close") : prev = Num(x, "prev") : value = Num(x, "value")
                ceiling = prev * 1.3 : floor = prev * 0.7
            End If
            Dim nvdr As Double = Num(x, "buy") + Num(x, "sell")
            Dim share As Double = If(value = 0, 0, nvdr / (2 * value) * 100)
            rows.Add(New KeyValuePair(Of Double, String)(share, String.Join(";", stock.Symbol, "{0}", Fmt(last), Fmt(ceiling), Fmt(floor),
                Fmt(last - prev), Fmt(If(prev = 0, 0, (last - prev) / prev * 100)), Fmt(share), Fmt(nvdr))))
        Next
        Dim ranked As List(Of String) = rows.OrderByDescending(Function(r) r.Key).Select(Function(r) r.Value).ToList()
        Return String.Join("|", ranked.Select(Function(r, i) String.Format(r, i + 1)))
    End Function
End Class
