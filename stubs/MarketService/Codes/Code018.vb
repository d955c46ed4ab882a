' Stand-in service code 018 (006 wcIndustryIndex): the SET industry indices, computed from market.xml.

Partial Public Class Market
    ''' <summary>
    ''' Param "" (not read). Reply: the SET industries in market.xml's order, which is the order of the IV fields
    ''' (record k = field 5 + k), joined by "|".
    ''' </summary>
    Private Function Code018(ByVal Param As String) As String
        Return Me.IndustryRecords("SET")
    End Function

    ''' <summary>
    ''' One record an industry of the market: symbol;prev;index;date;volume;value (K฿);;;broadcast id (IVV / IVM).
    ''' </summary>
    Private Function IndustryRecords(ByVal market As String) As String
        Return String.Join("|", Me.Industries.Where(Function(g) g.Market = market).Select(Function(g) String.Join(";",
            g.Symbol, Fmt(g.PrevIndex()), Fmt(g.Index()), Me.Date, Fmt(g.Volume(), 0), Fmt(g.Value() / 1000), "", "", g.Id)))
    End Function
End Class
