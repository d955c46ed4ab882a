' Stand-in service code 094 (011 wcFundamental): a symbol's last reported quarter, year to date and previous year,
' its broker recommendations of the last three months, free float and latest headline, from market.xml.

Partial Public Class Market
    ''' <summary>
    ''' Param "SYMBOL|excluded category ids". Reply: one ";" record of 35 fields: 0 symbol, 1 market,
    ''' 2-4 net income (quarter, year to date, previous year), 5-7 EPS, 8-10 dividend a share, 11-13 P/E,
    ''' 14-16 dividend yield as a fraction, 17 Form 246-2 filings Y/N, 18/19 buy/sell recommendations of the last three
    ''' months, 20 their last date or "-", 25 story id, 26 headline (escaped), 27 the year's projected net income or "-",
    ''' 28/29 this/previous quarter number, 30 news time, 31 news language, 32 free float % or "$", 33 news category,
    ''' 34 year of the quarter. Figures are empty when the symbol has no reported quarter.
    ''' </summary>
    Private Function Code094(ByVal Param As String) As String
        Dim parts() As String = Param.Split("|"c)
        Dim stock As Stock = Me.FindStock(parts(0))
        If stock Is Nothing Then Return "WS_ERROR:Unknown symbol " & parts(0)

        Dim f(34) As String
        For i As Integer = 0 To 34
            f(i) = ""
        Next
        f(0) = stock.Symbol
        f(1) = stock.Market
        Dim marketDate As Date = Date.ParseExact(Me.Date, "yyyy-MM-dd", CultureInfo.InvariantCulture)

        Dim statements As List(Of XElement) = Me.Xml.Root.Elements("statement") _
            .Where(Function(x) Attr(x, "symbol") = stock.Symbol) _
            .OrderBy(Function(x) Num(x, "year") * 10 + Num(x, "quarter")).ToList()
        f(28) = "-" : f(29) = "-" : f(34) = CStr(marketDate.Year - 1)
        If statements.Count > 0 Then
            Dim last As XElement = statements(statements.Count - 1)
            Dim year As Double = Num(last, "year")
            Dim quarter As Double = Num(last, "quarter")
            Dim periods()() As XElement = {
                New XElement() {last},
                statements.Where(Function(x) Num(x, "year") = year).ToArray(),
                statements.Where(Function(x) Num(x, "year") = year - 1).ToArray()}
            For k As Integer = 0 To 2
                Dim netIncome As Double = periods(k).Sum(Function(x) Num(x, "netIncome"))
                Dim eps As Double = Me.EarningsPerShare(stock, netIncome)
                Dim dps As Double = periods(k).Sum(Function(x) Num(x, "dps"))
                f(2 + k) = Fmt(netIncome)
                f(5 + k) = Fmt(eps, 3)
                f(8 + k) = Fmt(dps)
                f(11 + k) = If(eps = 0, "0", Fmt(stock.Last / eps, 3))
                f(14 + k) = If(stock.Last = 0, "0", Fmt(dps / stock.Last, 6))
            Next
            f(28) = CStr(quarter)
            f(29) = CStr(If(quarter = 1, 4, quarter - 1))
            f(34) = CStr(year)
        End If

        f(17) = If(Me.Xml.Root.Elements("form246").Any(Function(x) Attr(x, "symbol") = stock.Symbol), "Y", "N")
        Dim since As String = marketDate.AddMonths(-3).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        Dim recent As List(Of XElement) = Me.Xml.Root.Elements("forecast") _
            .Where(Function(x) Attr(x, "symbol") = stock.Symbol AndAlso Attr(x, "date") >= since).ToList()
        f(18) = CStr(recent.Where(Function(x) Attr(x, "rec") = "B").Count())
        f(19) = CStr(recent.Where(Function(x) Attr(x, "rec") = "S").Count())
        f(20) = If(recent.Count = 0, "-", recent.Max(Function(x) Attr(x, "date")))

        Dim projection As XElement = Me.Xml.Root.Elements("projection") _
            .FirstOrDefault(Function(x) Attr(x, "symbol") = stock.Symbol AndAlso Num(x, "year") = marketDate.Year)
        f(27) = If(projection Is Nothing, "-", Fmt(Num(projection, "netIncome")))

        Dim news As XElement = Me.LatestNews(stock, If(parts.Length > 1, parts(1), ""))
        If news IsNot Nothing Then
            f(25) = Attr(news, "id")
            f(26) = Encode(Attr(news, "headline"))
            f(30) = Attr(news, "time")
            f(31) = Attr(news, "lang")
            f(33) = Attr(news, "category")
        End If
        Dim freeFloat As XElement = Me.Xml.Root.Elements("freefloat").FirstOrDefault(Function(x) Attr(x, "symbol") = stock.Symbol)
        f(32) = If(freeFloat Is Nothing, "$", Fmt(Num(freeFloat, "percent")))
        Return String.Join(";", f)
    End Function
End Class
