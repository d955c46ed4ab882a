' Stand-in service code 011 (017 wcMarketInfo): the end-of-day summary of every main index, computed from the
' indices of market.xml and their member symbols.

Partial Public Class Market
    ''' <summary>
    ''' No parameter. Reply: one ";"-record of 198 fields, values in K฿ and volumes in shares:
    ''' 0-34 SET, SET50, SET100 and mai (SET: index;chg;%chg;value;deals;volume;vol up;vol down;vol unchanged;up;down;
    ''' unchanged; SET50 index;;;;prev;high;low; SET100 index;prev;high;low; mai as SET with its breadth in the same order),
    ''' 35-59 SET prev/high/low, SET50 and SET100 deals/value/volume, mai prev/high/low, open/P/E/P/BV of SET, SET50,
    ''' SET100 and mai, the date; 60-71 SET50 and SET100 up/unchanged/down and their volumes; from 72 on, 18 fields an
    ''' index (see IndexGroupFields) for SETHD, sSET, SETCLMV, SETTHSI, SETWB, SET50FF and SET100FF.
    ''' </summary>
    Private Function Code011(ByVal Param As String) As String
        Dim setIndex As Group = Me.FindGroup("SET")
        Dim set50 As Group = Me.FindGroup("SET50")
        Dim set100 As Group = Me.FindGroup("SET100")
        Dim mai As Group = Me.FindGroup("mai")
        Dim f As New List(Of String)

        f.AddRange({Fmt(setIndex.Index()), Fmt(setIndex.Change()), Fmt(setIndex.PercentChange()), Fmt(setIndex.Value() / 1000),
            Fmt(Me.Deals(setIndex), 0), Fmt(setIndex.Volume(), 0)})
        f.AddRange(Me.Breadth(setIndex, True))
        f.AddRange({Fmt(set50.Index()), "", "", "", Fmt(set50.PrevIndex()), Fmt(Me.LevelAt(set50, Function(s) s.High)),
            Fmt(Me.LevelAt(set50, Function(s) s.Low))})
        f.AddRange({Fmt(set100.Index()), Fmt(set100.PrevIndex()), Fmt(Me.LevelAt(set100, Function(s) s.High)),
            Fmt(Me.LevelAt(set100, Function(s) s.Low))})
        f.AddRange({Fmt(mai.Index()), Fmt(mai.Change()), Fmt(mai.PercentChange()), Fmt(mai.Value() / 1000),
            Fmt(Me.Deals(mai), 0), Fmt(mai.Volume(), 0)})
        f.AddRange(Me.Breadth(mai, True))

        f.AddRange({Fmt(setIndex.PrevIndex()), Fmt(Me.LevelAt(setIndex, Function(s) s.High)), Fmt(Me.LevelAt(setIndex, Function(s) s.Low))})
        For Each g As Group In {set50, set100}
            f.AddRange({Fmt(Me.Deals(g), 0), Fmt(g.Value() / 1000), Fmt(g.Volume(), 0)})
        Next
        f.AddRange({Fmt(mai.PrevIndex()), Fmt(Me.LevelAt(mai, Function(s) s.High)), Fmt(Me.LevelAt(mai, Function(s) s.Low))})
        For Each g As Group In {setIndex, set50, set100, mai}
            f.AddRange({Fmt(Me.LevelAt(g, Function(s) s.Open)), Fmt(Me.SectorRatio(g, "netIncome", 4)), Fmt(Me.SectorRatio(g, "equity", 1))})
        Next
        f.Add(Me.Date)

        f.AddRange(Me.Breadth(set50, False))
        f.AddRange(Me.Breadth(set100, False))
        For Each name As String In {"SETHD", "sSET", "SETCLMV", "SETTHSI", "SETWB", "SET50FF", "SET100FF"}
            f.AddRange(Me.IndexGroupFields(Me.FindGroup(name)))
        Next
        Return String.Join(";", f)
    End Function

    ''' <summary>
    ''' The 18 fields of one index: index;chg;%chg;prev;open;high;low;P/E;P/BV;deals;value (K฿);volume;up;unchanged;down;
    ''' vol up;vol unchanged;vol down.
    ''' </summary>
    Private Function IndexGroupFields(ByVal g As Group) As List(Of String)
        Dim f As New List(Of String) From {Fmt(g.Index()), Fmt(g.Change()), Fmt(g.PercentChange()), Fmt(g.PrevIndex()),
            Fmt(Me.LevelAt(g, Function(s) s.Open)), Fmt(Me.LevelAt(g, Function(s) s.High)), Fmt(Me.LevelAt(g, Function(s) s.Low)),
            Fmt(Me.SectorRatio(g, "netIncome", 4)), Fmt(Me.SectorRatio(g, "equity", 1)), Fmt(Me.Deals(g), 0),
            Fmt(g.Value() / 1000), Fmt(g.Volume(), 0)}
        f.AddRange(Me.Breadth(g, False))
        Return f
    End Function

    ''' <summary>
    ''' The members up, unchanged and down and the volumes they traded, as counts then volumes; with volumes first and
    ''' the order up, down, unchanged for the SET and mai blocks (SetAndMaiOrder).
    ''' </summary>
    Private Function Breadth(ByVal g As Group, ByVal SetAndMaiOrder As Boolean) As String()
        Dim up As IEnumerable(Of Stock) = g.Members.Where(Function(s) s.Last > s.Prev)
        Dim same As IEnumerable(Of Stock) = g.Members.Where(Function(s) s.Last = s.Prev)
        Dim down As IEnumerable(Of Stock) = g.Members.Where(Function(s) s.Last < s.Prev)
        If SetAndMaiOrder Then
            Return {Fmt(up.Sum(Function(s) s.Volume), 0), Fmt(down.Sum(Function(s) s.Volume), 0), Fmt(same.Sum(Function(s) s.Volume), 0),
                CStr(up.Count()), CStr(down.Count()), CStr(same.Count())}
        End If
        Return {CStr(up.Count()), CStr(same.Count()), CStr(down.Count()),
            Fmt(up.Sum(Function(s) s.Volume), 0), Fmt(same.Sum(Function(s) s.Volume), 0), Fmt(down.Sum(Function(s) s.Volume), 0)}
    End Function

    ''' <summary>
    ''' The trades of the day of the index's members.
    ''' </summary>
    Private Function Deals(ByVal g As Group) As Double
        Return g.Members.Sum(Function(s) Num(s.Xml, "deals"))
    End Function

    ''' <summary>
    ''' The level of the index with its members at the given prices (open, high or low) instead of the last.
    ''' </summary>
    Private Function LevelAt(ByVal g As Group, ByVal price As Func(Of Stock, Double)) As Double
        Dim prevValue As Double = g.Members.Sum(Function(s) s.Prev * s.Shares)
        If prevValue = 0 Then Return g.PrevIndex()
        Return g.PrevIndex() * g.Members.Sum(Function(s) price(s) * s.Shares) / prevValue
    End Function
End Class
