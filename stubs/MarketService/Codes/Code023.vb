' Stand-in service code 023 (018 wcSectoralIndices): the market overview, computed from the SET and SET50 indices,
' the sectors of market.xml and their member symbols.

Partial Public Class Market
    ''' <summary>
    ''' No parameter. Reply: "TAG#fields|…" with the records
    ''' SET#index;chg;%chg;deals;value (M฿);volume (K shares), DATETIME#dd/MM/yyyy HH:mm (only when market.xml gives
    ''' the trading date), SET50#index;chg;%chg;prev;high;low, one SECTOR#name;prev;index;chg;%chg;high;low;volume;
    ''' value (K฿) a sector in market.xml's order, then the five sectors of highest value (MOST#name;index;volume;
    ''' value (K฿)), the five rising most and the five falling most in % (GAINER# / LOSER#name;index;chg;%chg).
    ''' </summary>
    Private Function Code023(ByVal Param As String) As String
        Dim setIndex As Group = Me.FindGroup("SET")
        Dim set50 As Group = Me.FindGroup("SET50")
        Dim records As New List(Of String)

        records.Add("SET#" & String.Join(";", Fmt(setIndex.Index()), Fmt(setIndex.Change()), Fmt(setIndex.PercentChange()),
            Fmt(Me.Deals(setIndex), 0), Fmt(setIndex.Value() / 1000000), Fmt(setIndex.Volume() / 1000, 0)))
        If Me.Date <> "" Then
            records.Add("DATETIME#" & DateTime.ParseExact(Me.Date & " " & Me.Time, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) _
                .ToString("dd/MM/yyyy HH:mm", CultureInfo.InvariantCulture))
        End If
        records.Add("SET50#" & String.Join(";", Fmt(set50.Index()), Fmt(set50.Change()), Fmt(set50.PercentChange()),
            Fmt(set50.PrevIndex()), Fmt(Me.LevelAt(set50, Function(s) s.High)), Fmt(Me.LevelAt(set50, Function(s) s.Low))))
        For Each g As Group In Me.Sectors
            records.Add("SECTOR#" & String.Join(";", g.Symbol, Fmt(g.PrevIndex()), Fmt(g.Index()), Fmt(g.Change()), Fmt(g.PercentChange()),
                Fmt(Me.LevelAt(g, Function(s) s.High)), Fmt(Me.LevelAt(g, Function(s) s.Low)), Fmt(g.Volume(), 0), Fmt(g.Value() / 1000)))
        Next
        For Each g As Group In Me.Sectors.OrderByDescending(Function(s) s.Value()).Take(5)
            records.Add("MOST#" & String.Join(";", g.Symbol, Fmt(g.Index()), Fmt(g.Volume(), 0), Fmt(g.Value() / 1000)))
        Next
        For Each g As Group In Me.Sectors.Where(Function(s) s.Change() > 0).OrderByDescending(Function(s) s.PercentChange()).Take(5)
            records.Add("GAINER#" & String.Join(";", g.Symbol, Fmt(g.Index()), Fmt(g.Change()), Fmt(g.PercentChange())))
        Next
        For Each g As Group In Me.Sectors.Where(Function(s) s.Change() < 0).OrderBy(Function(s) s.PercentChange()).Take(5)
            records.Add("LOSER#" & String.Join(";", g.Symbol, Fmt(g.Index()), Fmt(g.Change()), Fmt(g.PercentChange())))
        Next
        Return String.Join("|", records)
    End Function
End Class
