' Stand-in service code 013 (008 wcImpactBySector): each SET sector's impact on the SET index, computed from the
' market value change of its member symbols in market.xml.

Partial Public Class Market
    ''' <summary>
    ''' No parameter. Reply: "sector;impact|…" in market.xml's sector order, impact in index points (4 decimals): the
    ''' SET index level moves with the SET's market value, so a sector adds previous SET level × its members' market value
    ''' change ÷ the SET's previous market value. The impacts add up to the SET index's change.
    ''' </summary>
    Private Function Code013(ByVal Param As String) As String
        Dim setIndex As Group = Me.Indices.First(Function(g) g.Symbol = "SET")
        Dim prevValue As Double = setIndex.Members.Sum(Function(s) s.Prev * s.Shares)
        Return String.Join("|", Me.Sectors.Select(Function(g) g.Symbol & ";" &
            Fmt(setIndex.PrevIndex() * g.Members.Sum(Function(s) (s.Last - s.Prev) * s.Shares) / prevValue, 4)))
    End Function
End Class
