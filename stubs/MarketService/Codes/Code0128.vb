' Stand-in service code 0128 (009 ucPercentNvdrTradeValueRanking): the trading days with NVDR figures, from market.xml.

Partial Public Class Market
    ''' <summary>
    ''' No param. Reply "yyyy-MM-dd;…": the dates of the nvdr elements, newest first.
    ''' </summary>
    Private Function Code0128(ByVal Param As String) As String
        Return String.Join(";", Me.Xml.Root.Elements("nvdr").Select(Function(x) Attr(x, "date")).Distinct().OrderByDescending(Function(d) d))
    End Function
End Class
