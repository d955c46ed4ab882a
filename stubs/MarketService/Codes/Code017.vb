' Stand-in service code 017 (005 wcSectorIndex): sector index records, computed from the sectors' member symbols
' in market.xml.

Partial Public Class Market
    ''' <summary>
    ''' Param "SECTOR" or a ";"-list of slots ("AGRI;;BANK"). Reply: one record a slot, joined by "|", an empty
    ''' record for an empty slot: name;index;chg;%chg;prev;index no (its SI field);P/E;P/BV;date;volume;value (K฿).
    ''' An unknown sector gives WS_ERROR.
    ''' </summary>
    Private Function Code017(ByVal Param As String) As String
        Dim records As New List(Of String)
        For Each name As String In Param.Split(";"c)
            If name.Trim() = "" Then
                records.Add("")
            Else
                Dim g As Group = Me.Sectors.FirstOrDefault(Function(s) s.Symbol = name.Trim().ToUpperInvariant())
                If g Is Nothing Then Return "WS_ERROR:Unknown sector " & name
                records.Add(String.Join(";", g.Symbol, Fmt(g.Index()), Fmt(g.Change()), Fmt(g.PercentChange()),
                    Fmt(g.PrevIndex()), CStr(g.No), Fmt(Me.SectorRatio(g, "netIncome", 4)), Fmt(Me.SectorRatio(g, "equity", 1)),
                    Me.Date, Fmt(g.Volume(), 0), Fmt(g.Value() / 1000)))
            End If
        Next
        Return String.Join("|", records)
    End Function

    ''' <summary>
    ''' The members' market value over the sum of a statement figure (million Baht) of their last reported quarters,
    ''' taken over the members that report it: netIncome of the last 4 quarters gives P/E, equity of the last one P/BV.
    ''' 0 when no member reports it.
    ''' </summary>
    Private Function SectorRatio(ByVal g As Group, ByVal figure As String, ByVal quarters As Integer) As Double
        Dim marketValue, total As Double
        For Each s As Stock In g.Members
            Dim last As List(Of XElement) = Me.Xml.Root.Elements("statement") _
                .Where(Function(x) Attr(x, "symbol") = s.Symbol AndAlso Attr(x, figure) <> "") _
                .OrderByDescending(Function(x) Num(x, "year") * 10 + Num(x, "quarter")).Take(quarters).ToList()
            If last.Count = quarters Then
                marketValue += s.Last * s.Shares
                total += last.Sum(Function(x) Num(x, figure)) * 1000000
            End If
        Next
        If total = 0 Then Return 0
        Return marketValue / total
    End Function
End Class
