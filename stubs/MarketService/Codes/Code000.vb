' Stand-in service code 000 (the host's lists): the symbol universe, the sectors and the industries with their
' broadcast ids, computed from market.xml.

Partial Public Class Market
    ''' <summary>
    ''' SYMBOL: "A|B|…" (upper case); SYMBOLNAME: "symbol;company name|…"; SYMBOLSET: the SET symbols "A|B|…"; SECTOR: "sector;SIV id|…"; INDUSTRY / INDUSTRYMAI: "industry;broadcast id|…"
    ''' of the SET / mai industries; WARRANT: the warrants "A|B|…".
    ''' </summary>
    Private Function Code000(ByVal Param As String) As String
        Select Case Param.Trim().ToUpperInvariant()
            Case "SYMBOL"
                Return String.Join("|", Me.Stocks.Select(Function(s) s.Symbol))
            Case "SYMBOLNAME"
                Return String.Join("|", Me.Stocks.Select(Function(s) s.Symbol & ";" & s.Name))
            Case "SYMBOLSET"
                Return String.Join("|", Me.Stocks.Where(Function(s) s.Market = "SET").Select(Function(s) s.Symbol))
            Case "SECTOR"
                Return String.Join("|", Me.Sectors.Select(Function(g) g.Symbol & ";" & g.Id))
            Case "INDUSTRY"
                Return String.Join("|", Me.Industries.Where(Function(g) g.Market = "SET").Select(Function(g) g.Symbol & ";" & g.Id))
            Case "INDUSTRYMAI"
                Return String.Join("|", Me.Industries.Where(Function(g) g.Market = "mai").Select(Function(g) g.Symbol & ";" & g.Id))
            Case "WARRANT"
                Return String.Join("|", Me.Xml.Root.Elements("warrant").Select(Function(x) Attr(x, "symbol")))
            Case Else
                Return "WS_ERROR:Bad parameter " & Param
        End Select
    End Function
End Class
