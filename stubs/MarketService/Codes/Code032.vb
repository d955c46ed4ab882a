' Stand-in service code 032 (019 wcWarrant): the figures of warrants and of their underlying symbols or indices
' from market.xml, with the underlying's historical volatility over the days asked.

Partial Public Class Market
    Private Const TRADING_DAYS_A_YEAR As Integer = 253
    Private Const WARRANT_BOARD_LOT As Integer = 100

    ''' <summary>
    ''' Param "WARRANT;trading days;dividend yield %", or several joined by "|" (a page of columns). A record an entry,
    ''' joined by "|"; an empty entry (";;") gives an empty record. Record fields (";"): warrant, expiry dd/MM/yyyy,
    ''' exercise price, ratio, units, last, volume (board lots), last update dd/MM/yyyy HH:mm:ss, underlying price,
    ''' volatility % (annual, of the last trading days' closes; "-" without history), Nu (listed shares, 0 for an
    ''' index), prev, dividend yield % (the one asked, else the underlying's dividend over its price), ceiling, floor,
    ''' board lot, underlying prev, underlying, its ceiling, floor and change, type (C/P).
    ''' An unknown warrant or a bad number of days gives WS_ERROR. Trading days default to 253.
    ''' </summary>
    Private Function Code032(ByVal Param As String) As String
        Dim records As New List(Of String)
        For Each entry As String In Param.Split("|"c)
            Dim parts() As String = (entry & ";;").Split(";"c)
            If parts(0).Trim() = "" Then
                records.Add("")
                Continue For
            End If
            Dim w As XElement = Me.Xml.Root.Elements("warrant").FirstOrDefault(Function(x) Attr(x, "symbol") = parts(0).Trim().ToUpperInvariant())
            If w Is Nothing Then Return "WS_ERROR:Unknown warrant " & parts(0)
            Dim days As Integer = TRADING_DAYS_A_YEAR
            If parts(1).Trim() <> "" AndAlso (Not Integer.TryParse(parts(1), days) OrElse days < 2) Then Return "WS_ERROR:Bad trading days " & parts(1)
            Dim dividend As Double = 0
            If parts(2).Trim() <> "" AndAlso Not Double.TryParse(parts(2), NumberStyles.Float, CultureInfo.InvariantCulture, dividend) Then
                Return "WS_ERROR:Bad dividend yield " & parts(2)
            End If

            Dim underlying As String = Attr(w, "underlying")
            Dim stock As Stock = Me.FindStock(underlying)
            Dim price As Double = 0, prev As Double = 0, ceiling As Double = 0, floor As Double = 0, shares As Double = 0
            If stock IsNot Nothing Then
                price = stock.Last : prev = stock.Prev : ceiling = stock.Ceiling : floor = stock.Floor : shares = stock.Shares
                If parts(2).Trim() = "" Then dividend = Me.DividendYield(stock)
            Else
                Dim index As Group = Me.FindGroup(underlying)
                price = index.Index() : prev = index.PrevIndex()
            End If
            Dim updated As String = Date.Parse(Me.Date & " " & Me.Time, CultureInfo.InvariantCulture).ToString("dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture)
            records.Add(String.Join(";", Encode(Attr(w, "symbol")),
                Date.Parse(Attr(w, "expiry"), CultureInfo.InvariantCulture).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture),
                Fmt(Num(w, "exercise")), Num(w, "ratio").ToString(CultureInfo.InvariantCulture), Fmt(Num(w, "units"), 0),
                Fmt(Num(w, "last")), Fmt(Num(w, "volume") / WARRANT_BOARD_LOT, 0), updated,
                Fmt(price), Me.HistoricalVolatility(underlying, price, days), Fmt(shares, 0), Fmt(Num(w, "prev")),
                Fmt(dividend), Fmt(Num(w, "ceiling")), Fmt(Num(w, "floor")), CStr(WARRANT_BOARD_LOT), Fmt(prev),
                Encode(underlying), Fmt(ceiling), Fmt(floor), Fmt(price - prev), Attr(w, "type")))
        Next
        Return String.Join("|", records)
    End Function

    ''' <summary>The dividend a share of the symbol's fundamentals over its last price, in %; 0 without one.</summary>
    Private Function DividendYield(ByVal stock As Stock) As Double
        Dim f As XElement = Me.Xml.Root.Elements("fundamental").FirstOrDefault(Function(x) Attr(x, "symbol") = stock.Symbol)
        If f Is Nothing OrElse stock.Last = 0 Then Return 0
        Return Num(f, "dps") / stock.Last * 100
    End Function

    ''' <summary>
    ''' Annual volatility in % of the daily log returns of the underlying's last closes and today's price, over the
    ''' last days returns (as many as its history holds): sample standard deviation × √253 × 100. "-" without history.
    ''' </summary>
    Private Function HistoricalVolatility(ByVal underlying As String, ByVal price As Double, ByVal days As Integer) As String
        Dim history As XElement = Me.Xml.Root.Elements("history").FirstOrDefault(Function(x) Attr(x, "symbol") = underlying)
        If history Is Nothing Then Return "-"
        Dim closes As List(Of Double) = Attr(history, "closes").Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries) _
            .Select(Function(c) Double.Parse(c, CultureInfo.InvariantCulture)).ToList()
        closes.Add(price)
        closes = closes.Skip(Math.Max(0, closes.Count - days - 1)).ToList()
        If closes.Count < 3 Then Return "-"
        Dim returns As List(Of Double) = Enumerable.Range(1, closes.Count - 1).Select(Function(i) Math.Log(closes(i) / closes(i - 1))).ToList()
        Dim mean As Double = returns.Average()
        Dim variance As Double = returns.Sum(Function(r) (r - mean) ^ 2) / (returns.Count - 1)
        Return Fmt(Math.Sqrt(variance * TRADING_DAYS_A_YEAR) * 100, 4)
    End Function
End Class
