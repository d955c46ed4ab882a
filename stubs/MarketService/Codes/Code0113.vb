' Stand-in service code 0113 (007 ucFundamentalStatus): the values of the fundamental status and the markets a symbol
' can be compared with, from market.xml; also the comparison and ranking shared by codes 0114 and 0116.

Partial Public Class Market
    ''' <summary>
    ''' Param: the package type "0"…"4". Reply "valueId;group;name;gradeUnit|…#marketId;marketName|…": the fsvalue
    ''' elements, then the main indices as markets (id and upper-case symbol, so the mai market is "MAI").
    ''' </summary>
    Private Function Code0113(ByVal Param As String) As String
        Dim package As Integer
        If Not Integer.TryParse(Param.Trim(), package) OrElse package < 0 OrElse package > 4 Then Return "WS_ERROR:Bad package type " & Param
        Dim values As IEnumerable(Of String) = Me.Xml.Root.Elements("fsvalue") _
            .Select(Function(x) String.Join(";", Attr(x, "id"), Attr(x, "group"), Attr(x, "name"), Attr(x, "unit")))
        Dim markets As IEnumerable(Of String) = Me.Indices.Select(Function(g) g.Id & ";" & g.Symbol.ToUpperInvariant())
        Return String.Join("|", values) & "#" & String.Join("|", markets)
    End Function

    ''' <summary>The fsvalue element of that id, Nothing when none.</summary>
    Private Function FundamentalValue(ByVal id As String) As XElement
        Return Me.Xml.Root.Elements("fsvalue").FirstOrDefault(Function(x) Attr(x, "id") = id.Trim())
    End Function

    ''' <summary>The symbol's fundamental element, Nothing when none.</summary>
    Private Function Fundamental(ByVal symbol As String) As XElement
        Return Me.Xml.Root.Elements("fundamental").FirstOrDefault(Function(x) Attr(x, "symbol") = symbol)
    End Function

    ''' <summary>
    ''' The symbols compared in a market: the members of the index whose id that is, and the symbol itself, ranked best
    ''' first by the value (a lower value first when the value is better="low"); symbols without the value are left out.
    ''' Each item: symbol and value; the rank of an item is one more than the number of items strictly better.
    ''' </summary>
    Private Function FundamentalRanking(ByVal stock As Stock, ByVal value As XElement, ByVal market As Group) As List(Of KeyValuePair(Of String, Double))
        Dim key As String = Attr(value, "key")
        Dim sign As Double = If(Attr(value, "better") = "low", 1, -1)
        Dim result As New List(Of KeyValuePair(Of String, Double))
        For Each s As Stock In market.Members.Concat({stock}).Distinct()
            Dim f As XElement = Me.Fundamental(s.Symbol)
            If f Is Nothing OrElse Attr(f, key) = "" Then Continue For
            result.Add(New KeyValuePair(Of String, Double)(s.Symbol, Num(f, key)))
        Next
        Return result.OrderBy(Function(p) sign * p.Value).ThenBy(Function(p) p.Key).ToList()
    End Function

    Private Shared Function FundamentalRank(ByVal ranking As List(Of KeyValuePair(Of String, Double)), ByVal value As Double, ByVal lowIsBetter As Boolean) As Integer
        Return 1 + ranking.Where(Function(p) If(lowIsBetter, p.Value < value, p.Value > value)).Count()
    End Function

    ''' <summary>The market (main index) of that id, Nothing when none.</summary>
    Private Function FundamentalMarket(ByVal id As String) As Group
        Return Me.Indices.FirstOrDefault(Function(g) g.Id = id.Trim())
    End Function
End Class
