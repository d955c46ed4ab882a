' Stand-in service code 0114 (007 ucFundamentalStatus): a symbol's quote, the grade and level of each value of its
' fundamental status within a market, and its company profile, from market.xml.

Partial Public Class Market
    ''' <summary>
    ''' Param "SYMBOL|marketId|packageType". Reply "last;PE;PBV;DPS;EPS;BVPS;prev;ceiling;floor#records#profile":
    ''' records "symbol;valueId;value;grade;level|…" for the values the symbol has; grade A+ A B+ B C+ C D+ D by its rank
    ''' among the market's symbols (eight equal steps from the top), level "r/n" (rank r of n); the profile escaped.
    ''' </summary>
    Private Function Code0114(ByVal Param As String) As String
        Dim parts() As String = Param.Split("|"c)
        If parts.Length <> 3 Then Return "WS_ERROR:Bad parameter " & Param
        Dim stock As Stock = Me.FindStock(parts(0))
        If stock Is Nothing Then Return "WS_ERROR:Unknown symbol " & parts(0)
        Dim market As Group = Me.FundamentalMarket(parts(1))
        If market Is Nothing Then Return "WS_ERROR:Unknown market " & parts(1)
        Dim f As XElement = Me.Fundamental(stock.Symbol)
        If f Is Nothing Then Return "WS_ERROR:No fundamental data for " & stock.Symbol

        Dim eps As Double = Num(f, "eps")
        Dim bvps As Double = Num(f, "bvps")
        Dim quote As String = String.Join(";", Fmt(stock.Last), Fmt(If(eps = 0, 0, stock.Last / eps)),
            Fmt(If(bvps = 0, 0, stock.Last / bvps)), Fmt(Num(f, "dps")), Fmt(eps, 3), Fmt(bvps), Fmt(stock.Prev),
            Fmt(stock.Ceiling), Fmt(stock.Floor))

        Dim grades() As String = {"A+", "A", "B+", "B", "C+", "C", "D+", "D"}
        Dim records As New List(Of String)
        For Each v As XElement In Me.Xml.Root.Elements("fsvalue")
            If Attr(f, Attr(v, "key")) = "" Then Continue For
            Dim value As Double = Num(f, Attr(v, "key"))
            Dim ranking As List(Of KeyValuePair(Of String, Double)) = Me.FundamentalRanking(stock, v, market)
            Dim rank As Integer = FundamentalRank(ranking, value, Attr(v, "better") = "low")
            Dim grade As String = grades(Math.Min(7, (rank - 1) * 8 \ ranking.Count))
            records.Add(String.Join(";", stock.Symbol, Attr(v, "id"), Fmt(value), grade, rank & "/" & ranking.Count))
        Next
        Return quote & "#" & String.Join("|", records) & "#" & Encode(Attr(f, "profile"))
    End Function
End Class
