' Stand-in service code 095 (004 wcForecast): a symbol's broker forecasts, its consensus projections for the
' market's year and the next two, and its latest headline outside the excluded news categories, from market.xml.

Partial Public Class Market
    ''' <summary>
    ''' Param "SYMBOL|excluded category ids" (ids joined by ","). Reply
    ''' "SYMBOL|broker#rec#target#short#date;…||12 projections|headline;yyyy-MM-dd HH:mm:ss;story id;lang;category":
    ''' brokers newest first; projections net income ×3, EPS ×3, dividend ×3, P/E ×3, empty for a year with none;
    ''' the headline escaped; ";" when there is no headline.
    ''' </summary>
    Private Function Code095(ByVal Param As String) As String
        Dim parts() As String = Param.Split("|"c)
        Dim stock As Stock = Me.FindStock(parts(0))
        If stock Is Nothing Then Return "WS_ERROR:Unknown symbol " & parts(0)

        Dim brokers As IEnumerable(Of String) = Me.Xml.Root.Elements("forecast") _
            .Where(Function(x) Attr(x, "symbol") = stock.Symbol) _
            .OrderByDescending(Function(x) Attr(x, "date")) _
            .Select(Function(x) String.Join("#", Attr(x, "broker"), Attr(x, "rec"), Fmt(Num(x, "target")), Attr(x, "short"), Attr(x, "date")))

        Dim year As Integer = CInt(Me.Date.Substring(0, 4))
        Dim netIncome(2), eps(2), dps(2), pe(2) As String
        For k As Integer = 0 To 2
            Dim y As String = CStr(year + k)
            Dim p As XElement = Me.Xml.Root.Elements("projection") _
                .FirstOrDefault(Function(x) Attr(x, "symbol") = stock.Symbol AndAlso Attr(x, "year") = y)
            netIncome(k) = "" : eps(k) = "" : dps(k) = "" : pe(k) = ""
            If p IsNot Nothing Then
                Dim e As Double = Me.EarningsPerShare(stock, Num(p, "netIncome"))
                netIncome(k) = Fmt(Num(p, "netIncome"))
                eps(k) = Fmt(e, 3)
                dps(k) = Fmt(Num(p, "dps"))
                If e <> 0 Then pe(k) = Fmt(stock.Last / e, 3)
            End If
        Next
        Dim projections As String = String.Join(";", netIncome.Concat(eps).Concat(dps).Concat(pe))

        Dim news As XElement = Me.LatestNews(stock, If(parts.Length > 1, parts(1), ""))
        Dim headline As String = ";"
        If news IsNot Nothing Then
            headline = String.Join(";", Encode(Attr(news, "headline")), Attr(news, "time"), Attr(news, "id"), Attr(news, "lang"), Attr(news, "category"))
        End If
        Return String.Join("|", stock.Symbol, String.Join(";", brokers), "", projections, headline)
    End Function

    ''' <summary>EPS of a net income in million Baht over the symbol's listed shares, rounded to 3 decimals.</summary>
    Private Function EarningsPerShare(ByVal stock As Stock, ByVal netIncome As Double) As Double
        If stock.Shares = 0 Then Return 0
        Return Math.Round(netIncome * 1000000 / stock.Shares, 3)
    End Function

    ''' <summary>
    ''' The symbol's newest news element whose category is not among the excluded ids ("16,200"), Nothing when none.
    ''' </summary>
    Private Function LatestNews(ByVal stock As Stock, ByVal excluded As String) As XElement
        Dim ids() As String = excluded.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
        Return Me.Xml.Root.Elements("news") _
            .Where(Function(x) Attr(x, "symbol") = stock.Symbol AndAlso Not ids.Contains(Attr(x, "category"))) _
            .OrderByDescending(Function(x) Attr(x, "time")) _
            .FirstOrDefault()
    End Function
End Class
