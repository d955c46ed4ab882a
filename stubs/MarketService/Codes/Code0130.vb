' Stand-in service code 0130 (014 ucFScoreGScoreAnalysis): a symbol's F-Score (Piotroski) or G-Score (Mohanram)
' checklist, each criterion evaluated from its statements and financials in market.xml.

Partial Public Class Market
    ''' <summary>
    ''' Param "SYMBOL|12 or 13|detail" (12 F-Score, 13 G-Score; detail "False" leaves the detail texts empty).
    ''' Reply: one row a criterion, then the total: "date;criterion;detail;Y|N|N/A|…", date = the end of the symbol's
    ''' latest reported quarter, whose year is compared with the year before (F) or with the median of the market's
    ''' symbols that report that year (G). A criterion whose figures are missing is N/A. The total passes (Y) from 7 of 9
    ''' (F) or 6 of 8 (G). "" for an empty symbol or one without that year's financials; an unknown symbol or score type
    ''' gives WS_ERROR.
    ''' </summary>
    Private Function Code0130(ByVal Param As String) As String
        Dim parts() As String = Param.Split("|"c)
        If parts.Length <> 3 Then Return "WS_ERROR:Bad parameter " & Param
        If parts(1) <> "12" AndAlso parts(1) <> "13" Then Return "WS_ERROR:Unknown score type " & parts(1)
        If parts(0).Trim() = "" Then Return ""
        Dim stock As Stock = Me.FindStock(parts(0))
        If stock Is Nothing Then Return "WS_ERROR:Unknown symbol " & parts(0)
        Dim detail As Boolean = parts(2).Trim().ToLowerInvariant() <> "false"

        Dim last As XElement = Me.Xml.Root.Elements("statement").Where(Function(x) Attr(x, "symbol") = stock.Symbol) _
            .OrderByDescending(Function(x) Num(x, "year") * 10 + Num(x, "quarter")).FirstOrDefault()
        If last Is Nothing Then Return ""
        Dim year As Integer = CInt(Num(last, "year"))
        If Me.Financial(stock.Symbol, year) Is Nothing Then Return ""
        Dim quarterEnd As String = New Date(year, CInt(Num(last, "quarter")) * 3, 1).AddMonths(1).AddDays(-1) _
            .ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)

        Dim rows As New List(Of String)
        Dim passed As Integer = 0
        ' One criterion: "a" passes against "b"; N/A when either is missing.
        Dim check = Sub(name As String, a As Double?, b As Double?, pass As Func(Of Double, Double, Boolean), text As Func(Of Double, Double, String))
                        Dim status As String = "N/A"
                        Dim shown As String = "no data"
                        If a.HasValue AndAlso b.HasValue Then
                            status = If(pass(a.Value, b.Value), "Y", "N")
                            shown = text(a.Value, b.Value)
                        End If
                        If status = "Y" Then passed += 1
                        rows.Add(String.Join(";", quarterEnd, name, If(detail, shown, ""), status))
                    End Sub
        Dim higher As Func(Of Double, Double, Boolean) = Function(a, b) a > b
        Dim lower As Func(Of Double, Double, Boolean) = Function(a, b) a < b
        Dim pct As Func(Of Double, String) = Function(v) (v * 100).ToString("0.00", CultureInfo.InvariantCulture) & "%"
        Dim mb As Func(Of Double, String) = Function(v) v.ToString("#,##0", CultureInfo.InvariantCulture) & " MB"
        Dim x2 As Func(Of Double, String) = Function(v) v.ToString("0.00", CultureInfo.InvariantCulture)
        Dim sym As String = stock.Symbol
        Dim total As Integer
        Dim title As String

        If parts(1) = "12" Then
            title = "F-Score"
            total = 9
            check("ROA > 0", Me.Ratio(sym, year, "netIncome", "assets"), 0, higher, Function(a, b) "ROA " & pct(a))
            check("Operating cash flow > 0", Me.Figure(sym, year, "cfo"), 0, higher, Function(a, b) "CFO " & mb(a))
            check("ROA higher than last year", Me.Ratio(sym, year, "netIncome", "assets"), Me.Ratio(sym, year - 1, "netIncome", "assets"),
                  higher, Function(a, b) "ROA " & pct(a) & " vs " & pct(b))
            check("Operating cash flow > net income", Me.Figure(sym, year, "cfo"), Me.Figure(sym, year, "netIncome"),
                  higher, Function(a, b) "CFO " & mb(a) & " vs NI " & mb(b))
            check("Lower long-term debt to assets", Me.Ratio(sym, year, "ltDebt", "assets"), Me.Ratio(sym, year - 1, "ltDebt", "assets"),
                  lower, Function(a, b) pct(a) & " vs " & pct(b))
            check("Higher current ratio", Me.Ratio(sym, year, "currentAssets", "currentLiabilities"),
                  Me.Ratio(sym, year - 1, "currentAssets", "currentLiabilities"), higher, Function(a, b) x2(a) & " vs " & x2(b))
            check("No new shares issued", Me.Figure(sym, year, "shares"), Me.Figure(sym, year - 1, "shares"),
                  Function(a, b) a <= b, Function(a, b) a.ToString("#,##0", CultureInfo.InvariantCulture) & " vs " &
                  b.ToString("#,##0", CultureInfo.InvariantCulture) & " M shares")
            check("Higher gross margin", Me.Ratio(sym, year, "grossProfit", "revenue"), Me.Ratio(sym, year - 1, "grossProfit", "revenue"),
                  higher, Function(a, b) pct(a) & " vs " & pct(b))
            check("Higher asset turnover", Me.Ratio(sym, year, "revenue", "assets"), Me.Ratio(sym, year - 1, "revenue", "assets"),
                  higher, Function(a, b) x2(a) & " vs " & x2(b))
        Else
            title = "G-Score"
            total = 8
            Dim peers As List(Of String) = Me.Stocks.Where(Function(s) s.Market = stock.Market AndAlso Me.Financial(s.Symbol, year) IsNot Nothing) _
                .Select(Function(s) s.Symbol).ToList()
            ' The symbol's measure against the median of the peers' that have one.
            Dim versus = Sub(name As String, measure As Func(Of String, Double?), pass As Func(Of Double, Double, Boolean), shown As Func(Of Double, String))
                             Dim values As List(Of Double) = peers.Select(measure).Where(Function(v) v.HasValue).Select(Function(v) v.Value).ToList()
                             check(name, measure(sym), Median(values), pass, Function(a, b) shown(a) & " vs median " & shown(b))
                         End Sub
            ' Variances of fractions, shown in %².
            Dim var As Func(Of Double, String) = Function(v) (v * 10000).ToString("0.00", CultureInfo.InvariantCulture)
            versus("ROA above market median", Function(s) Me.Ratio(s, year, "netIncome", "assets"), higher, pct)
            versus("Cash flow ROA above market median", Function(s) Me.Ratio(s, year, "cfo", "assets"), higher, pct)
            check("Operating cash flow > net income", Me.Figure(sym, year, "cfo"), Me.Figure(sym, year, "netIncome"),
                  higher, Function(a, b) "CFO " & mb(a) & " vs NI " & mb(b))
            versus("Earnings variability below market median", Function(s) Me.EarningsVariance(s, year), lower, var)
            versus("Sales growth variability below market median", Function(s) Me.SalesGrowthVariance(s, year), lower, var)
            versus("R&D intensity above market median", Function(s) Me.Ratio(s, year, "rnd", "assets"), higher, pct)
            versus("Capital expenditure intensity above market median", Function(s) Me.Ratio(s, year, "capex", "assets"), higher, pct)
            versus("Advertising intensity above market median", Function(s) Me.Ratio(s, year, "advertising", "assets"), higher, pct)
        End If
        rows.Add(String.Join(";", quarterEnd, "Total " & title & " : " & passed & " / " & total, If(detail, passed & " of " & total, ""),
            If(passed >= total - 2, "Y", "N")))
        Return String.Join("|", rows)
    End Function

    ''' <summary>The symbol's financial element of the year, Nothing when none.</summary>
    Private Function Financial(ByVal symbol As String, ByVal year As Integer) As XElement
        Return Me.Xml.Root.Elements("financial").FirstOrDefault(Function(x) Attr(x, "symbol") = symbol AndAlso Num(x, "year") = year)
    End Function

    ''' <summary>
    ''' A figure of the year: netIncome adds up the year's reported quarters, the rest come from the financial element.
    ''' Nothing when missing.
    ''' </summary>
    Private Function Figure(ByVal symbol As String, ByVal year As Integer, ByVal name As String) As Double?
        If name = "netIncome" Then
            Dim quarters As List(Of XElement) = Me.Xml.Root.Elements("statement") _
                .Where(Function(x) Attr(x, "symbol") = symbol AndAlso Num(x, "year") = year).ToList()
            If quarters.Count = 0 Then Return Nothing
            Return quarters.Sum(Function(x) Num(x, "netIncome"))
        End If
        Dim f As XElement = Me.Financial(symbol, year)
        If f Is Nothing OrElse Attr(f, name) = "" Then Return Nothing
        Return Num(f, name)
    End Function

    Private Function Ratio(ByVal symbol As String, ByVal year As Integer, ByVal numerator As String, ByVal denominator As String) As Double?
        Dim a As Double? = Me.Figure(symbol, year, numerator)
        Dim b As Double? = Me.Figure(symbol, year, denominator)
        If Not a.HasValue OrElse Not b.HasValue OrElse b.Value = 0 Then Return Nothing
        Return a.Value / b.Value
    End Function

    ''' <summary>Variance of the quarterly ROA (quarter's net income / its year's assets) of this year and the one before.</summary>
    Private Function EarningsVariance(ByVal symbol As String, ByVal year As Integer) As Double?
        Dim roa As New List(Of Double)
        For Each x As XElement In Me.Xml.Root.Elements("statement").Where(Function(s) Attr(s, "symbol") = symbol AndAlso Num(s, "year") >= year - 1 AndAlso Num(s, "year") <= year)
            Dim assets As Double? = Me.Figure(symbol, CInt(Num(x, "year")), "assets")
            If Not assets.HasValue Then Return Nothing
            roa.Add(Num(x, "netIncome") / assets.Value)
        Next
        Return Variance(roa)
    End Function

    ''' <summary>Variance of the yearly revenue growth up to this year, over the unbroken run of years with revenue.</summary>
    Private Function SalesGrowthVariance(ByVal symbol As String, ByVal year As Integer) As Double?
        Dim growth As New List(Of Double)
        Dim y As Integer = year
        While Me.Figure(symbol, y, "revenue").HasValue AndAlso Me.Figure(symbol, y - 1, "revenue").HasValue
            growth.Add(Me.Figure(symbol, y, "revenue").Value / Me.Figure(symbol, y - 1, "revenue").Value - 1)
            y -= 1
        End While
        Return Variance(growth)
    End Function

    ''' <summary>Population variance; Nothing for fewer than two values.</summary>
    Private Shared Function Variance(ByVal values As List(Of Double)) As Double?
        If values.Count < 2 Then Return Nothing
        Dim mean As Double = values.Average()
        Return values.Sum(Function(v) (v - mean) * (v - mean)) / values.Count
    End Function

    Private Shared Function Median(ByVal values As List(Of Double)) As Double?
        If values.Count = 0 Then Return Nothing
        Dim sorted As List(Of Double) = values.OrderBy(Function(v) v).ToList()
        Dim m As Integer = sorted.Count \ 2
        If sorted.Count Mod 2 = 1 Then Return sorted(m)
        Return (sorted(m - 1) + sorted(m)) / 2
    End Function
End Class
