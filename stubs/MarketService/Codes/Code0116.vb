' Stand-in service code 0116 (007 frmRanking): every symbol of a market ranked by one value of the fundamental
' status, from market.xml.

Partial Public Class Market
    ''' <summary>
    ''' Param "SYMBOL|valueId|marketId". Reply "symbol;rank;value|…", best first, the symbols escaped: the market's
    ''' symbols and the asked one, as code 0114 ranks them.
    ''' </summary>
    Private Function Code0116(ByVal Param As String) As String
        Dim parts() As String = Param.Split("|"c)
        If parts.Length <> 3 Then Return "WS_ERROR:Bad parameter " & Param
        Dim stock As Stock = Me.FindStock(parts(0))
        If stock Is Nothing Then Return "WS_ERROR:Unknown symbol " & parts(0)
        Dim value As XElement = Me.FundamentalValue(parts(1))
        If value Is Nothing Then Return "WS_ERROR:Unknown value " & parts(1)
        Dim market As Group = Me.FundamentalMarket(parts(2))
        If market Is Nothing Then Return "WS_ERROR:Unknown market " & parts(2)
        Dim ranking As List(Of KeyValuePair(Of String, Double)) = Me.FundamentalRanking(stock, value, market)
        Dim lowIsBetter As Boolean = Attr(value, "better") = "low"
        Return String.Join("|", ranking.Select(Function(p) String.Join(";", Encode(p.Key), FundamentalRank(ranking, p.Value, lowIsBetter), Fmt(p.Value))))
    End Function
End Class
